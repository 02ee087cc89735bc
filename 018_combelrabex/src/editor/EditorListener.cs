namespace com.belrabex.editor
{
    /**
	 * This interface allows to receive 
	 * change events of the formula editor model.
	 */
    public interface EditorListener {

		/**
		 * <p>Method called when the caret position of the editor changes.</p>
		 * <p>If the value change is the caret length, this method is also called.</p>
		 * @param source the editor model.
		 */
		void caretPositionChanged(com.belrabex.editor.EditorModelInterface source);
		
		/**
		 * Method called when a clipboard operation - cut or paste - is performed in the editor.
		 * @param source the editor model.
		 */
		void clipboardChanged(com.belrabex.editor.EditorModelInterface source);
		
		/**
		 * <p>Method called when chage is made in the content of the formula of the editor.</p>
		 * @param source
		 */
		void contentChanged(com.belrabex.editor.EditorModelInterface source);
		

		/**
		 * This method is called when the styles of the selection change on the editor.
		 * @param source
		 */
		void styleChanged(com.belrabex.editor.EditorModelInterface source);

		/**
		 * This method is called when the mathml has been setted to the editor.
		 * @param source
		 */
		void mathmlSetted(com.belrabex.editor.EditorModelInterface source);
	}
}
