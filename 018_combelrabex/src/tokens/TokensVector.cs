/*
 * Presents an existing token array as Tokens with no parent or position map: getParentPositions
 * returns null and toStringPosition just echoes both indices.
 */
namespace com.belrabex.tokens
{
	using com.belrabex.std;
	
	public class TokensVector:Tokens
	{
		private com.belrabex.std.Array<object> v;
		public TokensVector(com.belrabex.std.Array<object> v)
		{
			this.v = v;
		}
		public com.belrabex.std.Array<object> getVector()
		{
			return v;
		}
		public Tokens getParent()
		{
			return null;
		}
		public long[] getParentPositions(long a, long b)
		{
			return null;
		}
		public string toStringPosition(long a, long b)
		{
			return "Positions from " + a + " to " + b;
		}
	}
}
