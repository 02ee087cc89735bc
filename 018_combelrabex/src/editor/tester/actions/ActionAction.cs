using com.belrabex.util.test;

namespace com.belrabex.editor.tester.actions
{
	/// <summary>
	/// This action is a generic action for actions in the action list.
	/// </summary>
	public class ActionAction:Action
	{
		/// <summary>
		/// The action.
		/// </summary>
		private string action;

		/// <summary>
		/// Constructor
		/// </summary>
		public ActionAction()
		{
		}

		/// <summary>
		/// Do the action. 
		/// </summary>
		/// <param name="t">The EditorTest that must do the action.</param>
		public void doAction(EditorTest t)
		{
			EditorTest.editor.action(action);
		}

		/// <summary>
		/// Sets the name of the action.
		/// </summary>
		/// <param name="action">The action name.</param>
		public void setValue(string action)
		{
			this.action = action;
		}

	}
}
