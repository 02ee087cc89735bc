namespace com.belrabex.editor.tester.actions
{
    /**
	 * Implementing this interface means being an possible action to perform automatically.
	 */
    public interface Action {

		/// <summary>
		/// Performs one automated step on the editor under test.
		/// </summary>
		void doAction(com.belrabex.editor.tester.EditorTest editor);
	}
}
