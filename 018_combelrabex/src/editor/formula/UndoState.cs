/*
 * Distinguishes a normal state from an undo and from a redo.
 */
namespace com.belrabex.editor.formula
{
    internal enum UndoState
	{
		UNDO_NORMAL,
		UNDO_UNDO,
		UNDO_REDO
	}
}
