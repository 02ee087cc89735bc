/*
 * Types a string into the shared editor one UTF-16 char at a time, calling insertText once per
 * char, so "ab" gives two insertions.
 */
using com.belrabex.editor.tester;

namespace com.belrabex.editor.tester.actions
{
	public class KeysAction : Action
	{
		private string keys;

		public KeysAction()
		{
			
		}
		
		public void setValue (string keys) 
		{
			this.keys = keys;
		}
				
		public void doAction (EditorTest t) 
		{			
			for (int i = 0; i < this.keys.Length; i++)
			{
				int ch = this.keys[i];
				EditorTest.editor.insertText("" + (char)ch);
			}
		}
	}
}
