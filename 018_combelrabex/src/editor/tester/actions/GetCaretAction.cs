/*
 * Test step that checks the editor's caret position against an expected integer and reports both
 * values when they differ.
 */
using com.belrabex.std;
using com.belrabex.util.test;

namespace com.belrabex.editor.tester.actions
{
	public class GetCaretAction:Action
	{
		private int position;

		public GetCaretAction()
		{}

		public void doAction(EditorTest editor)
		{
			int currentPosition = EditorTest.editor.getCaret();

			editor.ass.testAssert(currentPosition == position, "Expected caret at position " + position + " but found caret at position " + currentPosition);
		}

		public void setValue(string value)
		{
			// Call setValue before doAction, or the expected position stays 0.
			position = Std.parseInt(value);
		}
	}
}
