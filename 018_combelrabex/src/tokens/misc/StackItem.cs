/*
 * Stack entry for TreeBuilder: a value, a precedence and a token index range.
 */
namespace com.belrabex.tokens.misc
{
	
	public class StackItem
	{
		public System.Object value;
		public int prec;
		public int begin;
		public int end;
	}
}
