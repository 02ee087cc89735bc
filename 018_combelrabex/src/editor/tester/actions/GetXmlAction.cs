/*
 * Test step that asserts the editor's current MathML equals an expected string given through
 * setValue; ContentAction feeds it the content it has just set. Both sides are compared as XML
 * without namespaces.
 */
using com.belrabex.util.test;

namespace com.belrabex.editor.tester.actions
{
	public class GetXmlAction:Action
	{
		private string getXml;

		public GetXmlAction()
		{}

		public void doAction(EditorTest t)
		{
			string actual = EditorTest.editor.getMathML();
			string expected = getXml;

			actual = t.removeNamespace(actual);
			expected = t.removeNamespace(expected);
			t.ass.testAssertXML(expected,actual, "Previously computed (expected)","Computed now","get xml");
		}

		public string getGetXml()
		{
			return getXml;
		}

		public void setValue(string getXml)
		{
			this.getXml = getXml;
		}

	}
}
