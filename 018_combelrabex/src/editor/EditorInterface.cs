using System;

namespace com.belrabex.editor
{
    /**
     * This is the EditorInterface which defines all the methods an editor 
     * class needs.
     */
    public interface EditorInterface {
         /**
         * Executes an action on the editor.
         * @param action The action to be executed.
         */
        void action(String action);

        /**
        * Forces the textfield to lose focus.
        */
        void blur();

        /**
        * Refocus to last position of caret.
        */
        void focus();

        /**
        * Returns the editorModel.
        * @return The editorModel.
        */
        com.belrabex.editor.EditorModelInterface getEditorModel();

         /**
         * Returns the mathml conatined in the editor.
         * @return The MathML string.
         */
        String getMathML();

         /**
         * Returns true if the formula in the editor empty, and false if any symbols are present.
         * @return if the formula in the editor empty, and false if any symbols are present.
         */
        bool isFormulaEmpty();

        /**
        * Returns true if the editor is ready to work with it.
        * @return true if the editor is ready.
        */
        bool isReady();

         /**
         * Sets the mathml on the editor and shows it.
         * @param mathml The MathML string.
         */
        void setMathML(String mathml);

         /**
         * Sets the toolbar hidden.
         * @param hidden if we always want to hide the toolbar.
         */
        void setToolbarHidden(bool hidden);
    }
}
