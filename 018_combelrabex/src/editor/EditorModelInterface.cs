using com.belrabex.editor.toolbar;
using com.belrabex.std;
using System;

namespace com.belrabex.editor
{
    /**
     * <p>This is the EditorModelInterface which defines all the methods an editor model
     * class needs.</p>
      <p>Probably you want to get use of the methos of this interface using the methods of your editor which is a wrapper of the EditorModelInterface.
     * </p>
     */

    public interface EditorModelInterface {

		/**
		 * Executes an action on the editor.
		 * @param action the action to be executed.
		 */
		void action(String action);

		/**
		 * Executes an action on the editor with the param speciefied.
		 * @param action the action to be executed.
		 * @param paramValue the value of the param needed.
		 */
		void actionWithParam(String action, String paramValue);

		/// <summary>
		/// Registered listeners receive caret, clipboard, content, style and MathML-set events.
		/// </summary>
		void addEditorListener(EditorListener listener);

		void removeEditorListener(EditorListener listener);


		/**
		 * This methods allows to do several changes in the formula without making
		 * several calls to the recalc method of the editormodel.
		 */
		void beginEventTransaction();

		/**
		 * This method clears the metrics cache.
		 */
		void clearMetricsCache();
		
		/**
		 * This method ends an event transaction.
		 * Calling this method causes a recalc and a ContentEvent call of the editor
		 * model.
		 */
		void endEventTransaction();


		/**
		 * This method converts a user string (sent by the user) to a String which represents an objects in the tree
		 * @param formula user string
		 * @return string which represents the same formula in the internal editor format.
		 */
		String formulaToStandard(String formula);

		/**
		 * This method gets where the caret is in the editor.
		 * @return the rectangle of the caret.
		 */
		Rectangle getCaretRectangle();
		
		/**
		 * This method gets the baseline of the formula inside the editor as a pixel value.
		 * @return the pixel value of the baseline.
		 */
		int getFormulaBaseline();
		
		/**
		 * This method gets the height of the formula inside the editor as a pixel value.
		 * @return the pixel value of the height.
		 */
		int getFormulaHeight();
		
		/**
		 * This method gets the width of the formula inside the editor as a pixel value.
		 * @return the pixel value of the width.
		 */
		int getFormulaWidth();
		
		/**
		 * This method returns the mathml of the current formula on the editor.
		 * @return returns the mathml of the current formula on the editor, or an empty mathml if the formula 
		 * doesn't exist.
		 */
		String getMathML();

		/**
		 * This method returns the position inside the editor following screen coordinates.
		 * @param x value of the width in px since the beginning of the editor.
		 * @param y value of the height in px since the beginning of the editor.
		 * @return the number which represents the position inside the editor.
		 */
		int getPositionFromPoint(int x, int y);

		/**
		 * This method returns the rectangles of the selection inside the editor.
		 * @return the rectangles of the selection in an array.
		 */
		Array<Rectangle> getSelectionRectangles();
		
		
		/**
		 * This method returns the toolbarModel associated to this editor.
		 * @return the associated toolbarModel.
		 */
		ToolbarModelInterface getToolbarModel();

 
		/**
		 * This method handles key events.
		 * @param keyCode code of the key pressed.
		 * @param shiftKey indicates if the shift key was pressed.
		 * @param ctrlKey indicates if the ctrl key was pressed.
		 * @return true if the event was canceled.
		 */  
		bool handleKeyEvent(int keyCode, bool shiftKey, bool ctrlKey);
		
		/**
		 * This method checks if a key event is handled by the editor
		 * without canceling the event.
		 * @param keyCode code of the key pressed.
		 * @param shiftKey indicates if the shift key was pressed.
		 * @param ctrlKey indicates if the ctrl key was pressed.
		 * @return true if the event would be canceled.
		 */  
		bool keyEventIsHandled(int keyCode, bool shiftKey, bool ctrlKey);

		/**
		 * This methods allows to insert mathml inside the editor.
		 * @param mathml the standard mathml inside the current context.
		 * @param caretOffset the caretOffset
		 */
		void insertMathML(String mathml, int caretOffset);

		/**
		 * This method inserts a string of text inside the editor.
		 * @param text the string of text to insert.
		 */
		void insertText(String text);

		/**
		 * This method checks if the current formula of the editor is empty.
		 * @return true if the formula is considered empty.
		 */
		bool isFormulaEmpty();
		
		/**
		 * This method checks if the editor needs a recalc.
		 * @return true if the recalc is needed.
		 */
		bool isRecalcNeeded();
		
		/**
		 * Paints the current viewable state of the editor calling the paint method of the root box.
		 * @param graphicsContext the graphicsContext with which the painting should be performed.
		 */
		void paint(GraphicsContext graphicsContext);

		/// <summary>
		/// Recomputes layout with the given graphics context; the size, baseline and rectangle
		/// getters rely on it having run.
		/// </summary>
		void recalc(GraphicsContext graphicsContext);

		/**
		 * Resets the editor.
		 */
		void reset();
		
		/// <summary>
		/// Selects the word around the given caret position.
		/// </summary>
		void selectWord(int caretPosition);

		/// <summary>
		/// The selection starts at caretBegin and covers length positions; a length of zero leaves
		/// just a caret.
		/// </summary>
		void setCaret(int caretBegin, int length);

		/**
		 * This method sets the mathml on the editor and shows it.
		 * @param mathml the mathml of the current formula to introduce.
		 */
		void setMathML(String mathml);

		/**
		 * This method converts a String which represents an objects in the tree to a user string (to send to the user)
		 * @param standard the internal format string which represents the formula.
		 * @return string which represents the same formula in a string that the user can understand.
		 */
		String standardToFormula(String standard);

		/// <summary>
		/// Start of the caret or selection, in the same position units that getPositionFromPoint
		/// returns.
		/// </summary>
		int getCaret();

		/// <summary>
		/// Length of the selection; zero when nothing is selected.
		/// </summary>
		int getCaretLength();

		/// <summary>
		/// The styles applied to boxes that have none of their own.
		/// </summary>
		void setDefaultStyles(BoxStyleInterface c);

		BoxStyleInterface getDefaultStyles();

		/// <summary>
		/// The defaults that were requested, which may differ from those in effect.
		/// </summary>
		BoxStyleInterface getDesiredDefaultStyles();

		void setSelectionStyles(BoxStyleInterface c);
		/// <summary>
		/// Styles at the caret or selection as they are stored.
		/// </summary>
		BoxStyleInterface getCurrentStyles();
		/// <summary>
		/// Styles at the caret or selection after inherited values are resolved.
		/// </summary>
		BoxStyleInterface getCurrentActualStyles();
		
		/// <summary>
		/// Editor configuration given as string key and value pairs.
		/// </summary>
		void setParams(Hash<string> parameters);
		
		/// <summary>
		/// Callers should wait for this to return true before using the model.
		/// </summary>
		bool isReady();
	}
}
