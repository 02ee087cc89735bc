/*
 * Test step that round-trips the editor's MathML by reading it, setting it back and reading it
 * again.
 */
using com.belrabex.javaEditor;
using com.belrabex.util.test;

namespace com.belrabex.editor.tester.actions
{
	public class GetSetAction:Action
	{
		public GetSetAction()
		{}

		public void doAction(EditorTest t)
		{
			string initial = EditorTest.editor.getMathML();
			EditorTest.editor.setMathML(initial);
			string last = EditorTest.editor.getMathML();

			initial = t.removeNamespace(initial);
			last = t.removeNamespace(last);

			// The two reads must match as XML after namespaces are removed.
			t.ass.testAssertXML(initial, last, "Initial value (expected)","Final value","get set xml");
		}
	}
}
