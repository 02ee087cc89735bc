using com.belrabex.editor.formula.box;
using com.belrabex.std;

namespace com.belrabex.editor.formula {
    /// <summary>
    /// Allows elementary undo functionality. Allows delete, insert and composition of inserts and deletions.
    /// </summary>
    public class UndoItem
    {
        public static int INSERT = 0;
        public static int DELETE = 1;
        public static int COMPOSE = 2;

        int undoMode;
        int x0, x1, mode;
        AbstractBox b;
        UndoItem ui1, ui2;

	    private UndoItem()
        {
        }

	    public static UndoItem newDelete(int i, int j, int mode)
        {
            UndoItem item = new UndoItem();
            item.undoMode = DELETE;
		    item.x0 = i;
		    item.x1 = j;
            item.mode = mode;
			return item;		
	    }

	    public static UndoItem newInsert(int i, int j, int mode, AbstractBox b)
        {
            UndoItem item = new UndoItem();
			item.undoMode = INSERT;
		    item.x0 = i;
		    item.x1 = j;
            item.mode = mode;
			item.b = b;
			return item;		
	    }

	    /// <summary>
	    /// Creates a new UndoItem that results from composition of several UndoItems.
	    /// </summary>
	    /// <param name="ui1"></param>
	    /// <param name="ui2"></param>
	    /// <returns>The result of composing ui1 with ui2</returns>
	    public static UndoItem newCompose(UndoItem ui1, UndoItem ui2)
        {
            UndoItem item = new UndoItem();
		    item.undoMode = COMPOSE;
		    item.ui1 = ui1;
		    item.ui2 = ui2;
		    return item;		
	    }

        /// <summary>
        /// Plays an undo item in a given model object
        /// </summary>
        /// <param name="f">The model object where this item will be played.</param>
	    public void play(FormulaModel f)
        {
		    if (undoMode == INSERT)
            {
			    f.setCaretMode(x0, x1 - x0, mode);
                f.insertBoxImpl(b,FormulaModel.PASTE_REASON,0,null, null);
		    }
            else if (undoMode == DELETE)
            {
			    f.setCaretMode(x0, x1 - x0, mode);
			    f.deleteSelectionImpl(false);
		    }
            else if (undoMode == COMPOSE)
            {
			    ui2.play(f);
			    ui1.play(f);
		    }
	    }
    }
}
