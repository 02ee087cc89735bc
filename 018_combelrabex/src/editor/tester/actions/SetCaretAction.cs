/*
 * Moves the editor caret using a value in the form "position,length"; for example "3,2" calls
 * setCaret(3, 2).
 */
using com.belrabex.editor.tester;
using com.belrabex.std;

namespace com.belrabex.editor.tester.actions
{
	public class SetCaretAction : Action
	{
		string value;

		public SetCaretAction()
		{
			
		}
		
		public void doAction (EditorTest t) 
		{
			// A value without exactly two comma-separated parts records a failed assertion, and
			// the caret is left unchanged.
			string[] parts = value.Split(',');
			t.ass.testAssert(parts.Length == 2, "Expected \"&lt;position>,&lt;length>\" format but \"" + value + "\" found.");
			if(parts.Length!=2) return;
			int pos = Std.parseInt(parts[0]);
			int len = Std.parseInt(parts[1]);
			EditorTest.editor.setCaret(pos,len);
		}
		
		public void setValue (string str) 
		{
			this.value = str;
		}
	}
}
