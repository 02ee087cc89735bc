/*
 * Sends one key event to the shared editor. The key code comes from setValue as text and is parsed
 * with Std.parseInt. setShift parses the shift flag from text.
 */
using com.belrabex.editor.tester;
using com.belrabex.std;

namespace com.belrabex.editor.tester.actions
{
	public class KeyAction : Action
	{
		private string key;
		private bool shift;
		private bool ctrl;
		public KeyAction ()
		{
			
		}

		public void setValue (string key)
		{
			this.key = key;
		}

		public void doAction (EditorTest t)
		{
			EditorTest.editor.handleKeyEvent(Std.parseInt(key),shift,ctrl);
		}

		public void setShift(string str)
		{
			shift = StdBoolean.valueOf(str).booleanValue();
		}
	}
}
