using com.belrabex.std;

namespace com.belrabex.editor.formula.services
{
	public class MathMLToInternalService
	{
		/// <summary>
		/// Matches every closing tag with spaces before its "&gt;", so "&lt;/mi  &gt;" becomes
		/// "&lt;/mi&gt;".
		/// </summary>
		public static EReg e = new EReg("\\<\\/([a-zA-Z]*) *\\>", "g");
		
		public MathMLToInternalService()
		{}
		
		public string toInternal(string mathml) 
        {
			mathml = e.replace(mathml, "</$1>");
			return mathml;
		}
	
	}
}
