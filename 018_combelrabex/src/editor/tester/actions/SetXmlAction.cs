/*
 * Loads MathML into the shared editor. The string stored by setValue goes unchanged to setMathML,
 * and getGetXml returns it.
 */
using com.belrabex.editor.tester;

namespace com.belrabex.editor.tester.actions
{
	public class SetXmlAction : Action
	{
		private string getXml;
		
		public SetXmlAction()
		{
		}
		
		public void doAction (EditorTest t) 
		{
			EditorTest.editor.setMathML(this.getXml);
		}
		public string getGetXml()
		{
			return getXml;
		}
		
		public void setValue (string getXml) 
		{
			this.getXml = getXml;
		}
	}
}
