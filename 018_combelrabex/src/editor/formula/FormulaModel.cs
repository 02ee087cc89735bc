/*
 * Keeps an editable formula as a tree of boxes under a TopBox root, with a caret or selection
 * given as a position plus a signed length over the tree's linear positions. Inserts, deletes,
 * pastes, style changes and matrix row/column actions go through insertBoxImpl and
 * deleteSelectionImpl. These record inverse undo items, which are merged per modification group,
 * then move the caret and raise change flags. Styles propagate down the tree lazily through
 * validity flags, and layout is computed by recalc. Geometry queries throw until the root's layout
 * is valid again. XML goes through Serializer and StandardMathML, and callers poll the changed
 * flags and clear them with resetStates.
 */
using System;
using com.belrabex.std;
using com.belrabex.editor.formula.box;
using com.belrabex.util.css;
using com.belrabex.util.xml;

namespace com.belrabex.editor.formula
{

	/**
	 * A class that represents a mathematical formula.
	 */
	public class FormulaModel:DefaultStylesProvider {
		
		/**
		 * Use this when reason of model modification is an insertion
		 */
		public const int INSERT_REASON = 0;
		
		/**
		 * Use this when reason of model modification is a deletion
		 */
		public const int DELETE_REASON = 1;

		/**
		 * Use this when reason of model modification is some styles changed.
		 */
		public const int STYLES_REASON = 2;
		
		/**
		 * Use this when reason of model modification is a paste action
		 */
		public const int PASTE_REASON = 3;
		
		/**
		 * Use this when reason of model modification is an undo
		 */
		public const int UNDO_REASON = 4;
	
		/// <summary>
		/// Root of the tree. setBox wraps any non-TopBox in a TopBox, so after construction this is
		/// always a TopBox.
		/// </summary>
		private AbstractBox box;//Root of the box tree.
		
		//Carret
		private int caretBegin;//Carret position
		/// <summary>
		/// caretBegin is the moving end and caretBegin+caretLength is the anchor, so the length is
		/// negative when the anchor lies to the left; for example, begin 7 with length -3 covers
		/// positions 4 to 7.
		/// </summary>
		private int caretLength;//Carret length
		/// <summary>
		/// Passed to the selection by getSelection; setCaret always resets it to 0.
		/// </summary>
		private int caretMode;
		
		//undo/redo
		private Array<UndoItem> undoBuffer;
		/// <summary>
		/// getUndoBuffer replaces this with an empty array whenever it runs in UNDO_NORMAL state,
		/// so starting any ordinary edit drops the redo history.
		/// </summary>
		private Array<UndoItem> redoBuffer;
		/// <summary>
		/// Length of the target buffer when the current modification group began; every item pushed
		/// beyond it is composed into a single item.
		/// </summary>
		private int undoGroupPosition;//undo position on push
		
		/// <summary>
		/// Chooses the buffer that pushUndo fills: while an undo plays, inverses go to redoBuffer;
		/// while a redo plays, they go to undoBuffer without clearing redo.
		/// </summary>
		private UndoState undoState;

		/// <summary>
		/// paste inserts cloneBox() of this, so one copy can be pasted repeatedly.
		/// </summary>
		private AbstractBox copyBuffer;

		/*
		 * Content, caret, clipboard and style changed flags are for optimization.
		 */
		private bool contentChanged;
		private bool caretPositionChanged;
		private bool clipboardChanged;
		private bool styleChanged;
		/// <summary>
		/// Converts between standard MathML and the serializer's XML in both directions.
		/// </summary>
		private StandardMathML standardMathML;

		/// <summary>
		/// Base style that getDefaultStyle clones for every box; only P is set here.
		/// </summary>
		private BoxStyle defaultStyles;
		/// <summary>
		/// Only returned by getDesiredDefaultStyles; styling inside this class reads defaultStyles.
		/// </summary>
		private BoxStyle originalDefaultStyles;
		/// <summary>
		/// Cached style for the next insertion at the caret; null means stale and is rebuilt by
		/// updateCurrentStyles.
		/// </summary>
		private BoxStyle currentStyles;
		/// <summary>
		/// currentStyles joined with the default style of the box at the caret position.
		/// </summary>
		private BoxStyle currentActualStyles;

		public FormulaModel() {
		
			// Serializes a blank instance of each box type once in INIT_MODE before any real formula
			// is read or written.
			Serializer s = new Serializer();
			s.setMode(Serializer.INIT_MODE);
			(new com.belrabex.editor.formula.box.FractionBox()).onSerialize(s);
			(new com.belrabex.editor.formula.box.TextBox()).onSerialize(s);
			(new com.belrabex.editor.formula.box.TokensBox()).onSerialize(s);
			(new com.belrabex.editor.formula.box.TopBox()).onSerialize(s);
			(new com.belrabex.editor.formula.box.SubSupBox()).onSerialize(s);
			(new com.belrabex.editor.formula.box.RootBox()).onSerialize(s);
			(new com.belrabex.editor.formula.box.BracketsBox()).onSerialize(s);
			(new com.belrabex.editor.formula.box.MatrixBox()).onSerialize(s);
			(new com.belrabex.editor.formula.box.UnderOverBox()).onSerialize(s);
			(new com.belrabex.editor.formula.box.ActionBox()).onSerialize(s);

			standardMathML=new StandardMathML();
			defaultStyles=new BoxStyle();
			defaultStyles.setP(100);

			originalDefaultStyles=new BoxStyle();
			originalDefaultStyles.setP(100);
			originalDefaultStyles.setFontSize(16);
			originalDefaultStyles.setColor(0);
			originalDefaultStyles.setFontFamily("SansSerif");
			originalDefaultStyles.setFlag(BoxStyle.ITALIC_FLAG,false);
			originalDefaultStyles.setFlag(BoxStyle.BOLD_FLAG,false);
			originalDefaultStyles.setDisplayStyle(true);

			// Must run after the style fields are set, because setBox calls updateStyles, which
			// reads defaultStyles through getActualStyle.
			reset();
		}

		/// <summary>
		/// Paints in pre-order: each box draws with its own actualStyles inside a translation to
		/// its x/y, then its children, so child coordinates are relative to the parent.
		/// </summary>
		public void paintBox(AbstractBox b,GraphicsContext gc) {
			int n=b.getCount();
			gc.beginTranslate(b.x,b.y,b.width,b.height);
			gc.setStyle(b.actualStyles);
			b.onPaint(gc);
			for(int k=0;k<n;k++) {
				AbstractBox q=b.getChild(k);
				paintBox(q,gc);
			}
			gc.endTranslate(b.x,b.y,b.width,b.height);
		}
		/// <summary>
		/// After layout, currentActualStyles is refreshed, then needsRecalc throws if the root is
		/// still invalid.
		/// </summary>
		public void recalcBox(AbstractBox b,GraphicsContext gc) {
			updateCalc(b,gc);
			updateCurrentActualStyles();
			needsRecalc();
		}

		public void paint(GraphicsContext graphicsContext) {
			graphicsContext.setStyle(getDefaultStyles());
			paintBox(getBox(),graphicsContext);
		}

		public void recalc(GraphicsContext graphicsContext) {
			graphicsContext.setStyle(getDefaultStyles());
			recalcBox(getBox(),graphicsContext);
		}
		/// <summary>
		/// Post-order layout: children are calculated before the parent's onCalc. If any child's
		/// onPostCalc returns true, the parent runs onCalc once more. A box that is already valid
		/// is skipped together with its whole subtree.
		/// </summary>
		private void updateCalc(AbstractBox b,GraphicsContext gc) {
			int n=b.getCount();
			
			if(!b.isCalcValid) {
				b.isCalcValid=true;
				for(int k=0;k<n;k++) {
					AbstractBox q=b.getChild(k);
					updateCalc(q,gc);
				}
				gc.setStyle(b.actualStyles);
				b.onCalc(gc);
				bool postCalc=false;
				for(int k=0;k<n;k++)
					if(b.getChild(k).onPostCalc(gc))
						postCalc=true;
				if(postCalc)
					b.onCalc(gc);
			}
		}

		/// <summary>
		/// Adds the parent's script level to the box's own level and scales P by its magnitude: 1
		/// gives 0.75, 2 gives 0.625, and 3 or more gives 0.5. For example, own level 1 under a
		/// parent at level 1 gives level 2, so P 100 becomes 62.5. A negative level scales like its
		/// absolute value.
		/// </summary>
		public BoxStyle getActualStyle(BoxStyle styles,AbstractBox b,AbstractBox parent) {
			BoxStyle actualStyles=styles.cloneStyle();
			BoxStyle defaultStyles=getDefaultStyle(b);
			actualStyles=BoxStyle.join(defaultStyles,actualStyles);

			//Check script level
			int parentScriptLevel;
			if(parent!=null)
				parentScriptLevel=parent.actualStyles.getScriptLevel();
			else
				parentScriptLevel=0;
			actualStyles.setScriptLevel(actualStyles.getScriptLevel()+parentScriptLevel);
			int scriptLevel=actualStyles.getScriptLevel();

			bool subsup=scriptLevel>0;
			if(!subsup) scriptLevel=-scriptLevel;

			double scale=1.0;

			if(scriptLevel==1) scale=0.75;
			else if(scriptLevel==2) scale=0.625;
			else if(scriptLevel>=3) scale=0.5;

			actualStyles.setP(actualStyles.getP()*scale);
			return actualStyles;
		}

		public AbstractBox getBox() {
			return this.box;
		}

		/// <summary>
		/// reset0 clears the caret and undo history first, so replacing the box cannot be undone. A
		/// non-TopBox is wrapped and handled by the recursive call.
		/// </summary>
		public void setBox(AbstractBox b) {
			reset0();
			if(!(b is TopBox)) {
				TopBox tb=new TopBox();
				tb.insertBox(0,b);
				setBox(tb);
			} else {
				box=b;
			}
			updateStyles(box);
			raiseContentChanged();
		}

		/// <summary>
		/// Climbs to the root so propagation runs top-down and each parent's styles are current
		/// before its children are joined with them.
		/// </summary>
		public void updateStyles(AbstractBox b) {
			if(b.isStylesValid) return;
			while(b.getParent()!=null)
				b=b.getParent();
			updateStylesRec(b,false);
		}

		/// <summary>
		/// Only boxes flagged as changed, or lying under a changed box, have their styles joined
		/// with the parent's and get onStyle and new actualStyles. Recursion stops at any box whose
		/// styles are already valid.
		/// </summary>
		private void updateStylesRec(AbstractBox b,bool changed) {
			if(b.isStylesValid) return;
			b.isStylesValid=true;
			if(b.isStylesChanged || changed) {
				AbstractBox parent=b.getParent();
				if(parent!=null)
					b.styles=BoxStyle.join(parent.styles,b.styles);
				b.onStyle();
				b.actualStyles=getActualStyle(b.styles,b,b.getParent());
			}
			int count=b.getCount();
			for(int i=0;i<count;i++) {
				AbstractBox child=b.getChild(i);
				updateStylesRec(child,b.isStylesChanged?true:changed);
			}
			b.isStylesChanged=false;
		}

		/// <summary>
		/// Width, height and baseline throw unless recalc has run since the last change.
		/// </summary>
		public int getWidth() {
			needsRecalc();
			return box.width;
		}

		public int getHeight() {
			needsRecalc();
			return box.height;
		}

		public int getBaseline() {
			needsRecalc();
			return box.baseline;
		}

		public int getCaret() {
			return caretBegin;
		}

		public int getCaretLength() {
			return caretLength;
		}

		public void setCaret(int caretBegin,int length) {
			setCaretMode(caretBegin,length,0);
		}
		
		public void setCaretMode(int caretBegin,int length,int mode) {
			this.caretBegin=caretBegin;
			this.caretLength=length;
			this.caretMode=mode;
			raiseCaretPositionChanged();
		}

		/// <summary>
		/// Without shift, the target is clamped to 0..n-1 and then stepped in the direction of
		/// motion past non-editable positions. If it runs off an end, the search restarts from the
		/// clamped target in the opposite direction, and if that also fails the caret stays. With
		/// shift, the anchor stays fixed and only the moving end travels.
		/// </summary>
		public void moveCaret(int pos,bool shift) {
			if(pos==0)
				return;
			int n;
			if(!shift) {
				n=BoxUtils.getAllPositions(box);
				int m=pos>=0?1:-1;
				int newPos=caretBegin+pos;
				newPos=com.belrabex.common.WInteger.min(com.belrabex.common.WInteger.max(newPos,0),n-1);
				bool triedReverse=false;
				// Example: n=10, caret 8, pos +3 gives 9; if 9 is not editable, 10 is out of
				// range, so the search reverses and tries 9, 8 and so on.
				while(!getSelection0(newPos,0).isEditable()) {
					newPos+=m;
					if(newPos<0 || newPos>=n)
					{
						if(triedReverse)
						{
							newPos=caretBegin;
							break;
						}
						m=-m;
						newPos=caretBegin+pos;
						newPos=com.belrabex.common.WInteger.min(com.belrabex.common.WInteger.max(newPos,0),n-1);
						triedReverse=true;
					}
				}
				setCaret(newPos,0);
			} else {

				//Advance the cursor to the next position; if the same selection is generated,
				//advance one more position. Repeat until a new selection is generated.

				n=BoxUtils.getAllPositions(box);
				AbstractSelection sel=getSelection();

				// Lengths are taken from the selection objects, so steps that produce the same
				// selection as before are passed over.
				int selLength=sel.getEndPosition()-sel.getBeginPosition();

				int currNonEqualSelLength=-1;

				int newEnd=caretBegin;
				int newBegin=caretBegin+caretLength;
				

				int lastPos=newEnd;
				bool changed=false;

				bool done=false;
				bool start=false;

				do {
					newEnd=newEnd+pos;
					// If the end is reached before any different selection appears, lastPos is
					// still the old caretBegin and the final setCaret leaves the selection as it
					// was.
					if(newEnd<0 || newEnd>=n) {
						break;
					}
					sel=getSelection0(newEnd,newBegin-newEnd);
					int curSelLength=sel.getEndPosition()-sel.getBeginPosition();
					// The first length that differs from the original is the target size; stepping
					// continues while the length stays at that size and stops when it changes
					// again.
					if(!start && curSelLength != selLength)
					{
						start=true;
						currNonEqualSelLength=curSelLength;
					}
					if(start && curSelLength!=currNonEqualSelLength)
						done=true;
					if(start && !done) {
						// Only editable positions become the caret; the last position visited is
						// the fallback when none was editable.
						if(isEditable(newEnd,false)) {
							setCaret(newEnd,newBegin-newEnd);
							changed=true;
						}
						
						lastPos=newEnd;
				
					}

				} while (!done);
				

				if(!changed)
					setCaret(lastPos,newBegin-lastPos);
			}
		}

		private bool isEditable(int x0,bool selection) {
			BoxPosition bpos=BoxUtils.findBoxPosition(box,x0);

			return bpos.b.isEditableLocalPosition(bpos.x,selection);
		}

		public void selectWord(int position) {
			AbstractBox b=getBoxByPosition(position);
		}

		private SelectableBox getBoxByPosition(int position) {
			AbstractSelection selection=getSelection0(position,0);
			return selection.getBox();
		}

		/// <summary>
		/// Returns null while a range is selected.
		/// </summary>
		public SelectableBox getCurrentBox() {
			if(caretLength!=0) {
				return null;
			}
			return getBoxByPosition(caretBegin);
		}

		/// <summary>
		/// Converts the signed length into a forward range; begin 7 with length -3 becomes
		/// select(4,3).
		/// </summary>
		private AbstractSelection getSelection0(int begin,int length) {
			if(length>0)
				return BoxUtils.select(box,begin,length);
			else
				return BoxUtils.select(box,begin+length,-length);
		}

		public AbstractSelection getSelection() {
			AbstractSelection a=getSelection0(caretBegin,caretLength);
			a.setMode(caretMode);
			return a;
		}

		/// <summary>
		/// Places the caret at the selection's start with a forward length and keeps the
		/// selection's mode.
		/// </summary>
		public void setSelection(AbstractSelection s) {
			int a=s.getBeginPosition();
			setCaretMode(a,s.getEndPosition()-a,s.getMode());
		}

		/// <summary>
		/// Gives the first rectangle of the position, or null when the position is not editable;
		/// throws if layout is stale.
		/// </summary>
		public Rectangle getPositionRectangle(int n) {
			AbstractSelection sel=getSelection0(n,0);
			needsRecalc();
			if(sel.isEditable())
				return sel.getRectangles()[0];
			else
				return null;
		}
		public Rectangle getCaretRectangle() {
			return getPositionRectangle(caretBegin);
		}

		/// <summary>
		/// Returns null when no range is selected.
		/// </summary>
		public Array<Rectangle> getSelectionRectangles() {
			if(caretLength==0)
				return null;
			AbstractSelection sel=getSelection();
			needsRecalc();
			return sel.getRectangles();
		}

		public void insertBox(AbstractBox box,int reason,int caretOffset) {
			beginModificationGroup();
			insertBoxImpl(box,reason,caretOffset,getCurrentStyles(),null);
			endModificationGroup();
		}

		/// <summary>
		/// The current selection is removed first. For STYLES_REASON, and for INSERT_REASON when
		/// the new box has at least one position, the removed content is inserted again at the
		/// caret afterwards; with box null and STYLES_REASON this just restyles the selection with
		/// selStyles. For other reasons the selection is replaced. caretOffset &gt; 0 moves the
		/// caret forward afterwards; insertChar uses 1.
		/// </summary>
		public void insertBoxImpl(AbstractBox box,int reason,int caretOffset,
			BoxStyle styles,BoxStyle selStyles) {
			AbstractBox removedBox=null;
			bool setCaretAtEnd;
			if(reason==STYLES_REASON) {
				// For style changes the caret keeps the selection's direction; otherwise it lands
				// at the end unless a positive offset will move it.
				setCaretAtEnd=caretLength<0;
			} else {
				setCaretAtEnd=caretOffset<=0;
			}
			removedBox=deleteSelectionImpl(true);
			if(box!=null) {
				insertBox0(box,setCaretAtEnd,styles,reason);
			}
			if(caretOffset>0) {
				moveCaret(caretOffset,false);
			}
			if(removedBox!=null &&
				(reason==STYLES_REASON || (
				(BoxUtils.getAllPositions(box)>=1 &&
				reason==INSERT_REASON)))) {
				insertBox0(removedBox,setCaretAtEnd,selStyles,reason);
			}
		}

		private void insertBox0(AbstractBox box,bool setCaretAtEnd,
			BoxStyle styles,int reason) {
			InsertBox insBox=new InsertBox(this);
			AbstractSelection sel=getSelection();
			int oldBegin=sel.getBeginPosition();
			sel=insBox.insertBox(sel,getBox(),box.cloneBox(),
				styles,reason);
			// A null result means nothing was inserted: no caret change, no undo item and no
			// change flag.
			if(sel==null)
				return;
			int begin=sel.getBeginPosition();
			int end=sel.getEndPosition();

			insBox.trimTextBox(getBox(),begin,end,reason);

			// The caret collapses unless this is a style change or the selection asks to stay
			// selected, in which case the inserted range stays selected.
			if(reason!=STYLES_REASON && !sel.keepSelectionAfterModification()) {
				if(setCaretAtEnd) {
					setCaret(end,0);
				} else {
					setCaret(begin,0);
				}
			} else {
				if(setCaretAtEnd) setCaret(end,begin-end);
				else setCaret(begin,end-begin);
			}

			// The inverse of an insertion is deleting the inserted range.
			undoDelete(begin,end,sel.getMode());
			updateStyles(sel.getBox());
			raiseContentChanged();

		}

		/// <summary>
		/// After deletion the remaining selection is read back. An empty, non-editable result keeps
		/// the selection flag but is collapsed and stepped one position right to reach an editable
		/// spot.
		/// </summary>
		public AbstractBox deleteSelection() {
			beginModificationGroup();
			AbstractBox del=deleteSelectionImpl(false);
			if(del!=null) {
				AbstractSelection sel=getSelection();
				int begin=sel.getBeginPosition();
				int end=sel.getEndPosition();
				if(!sel.keepSelectionAfterModification()) {
					setCaret(begin,0);
				} else {
					if(end-begin==0 && !sel.isEditable()) {
						setCaret(begin,0);
						moveCaret(1,false);
					} else {
						setCaret(begin,end-begin);
					}
				}
			}
			endModificationGroup();
			return del;
		}

		/// <summary>
		/// An empty selection returns null and records nothing. The selection box is taken before
		/// deletion so undo can reinsert it and the caller can get it back. After a successful
		/// delete, the selection bounds describe what remains.
		/// </summary>
		public AbstractBox deleteSelectionImpl(bool beforeInsert) {
			AbstractSelection sel=getSelection();

			AbstractBox sb=sel.getSelectionBox();
			if(sel.getBeginPosition()==sel.getEndPosition())
				return null;
			if(sel.deleteSelection(beforeInsert)) {
				int begin=sel.getBeginPosition();
				int end=sel.getEndPosition();
				InsertBox ib=new InsertBox(this);
				ib.trimTextBox(getBox(),begin,end,DELETE_REASON);
				setCaret(begin,end-begin);
				undoInsert(begin,end,sel.getMode(),sb);
				updateStyles(box);
				raiseContentChanged();
				return sb;
			}
			return null;
		}

		/// <summary>
		/// Composes the new item with the group's last item. For example, if a group starts at
		/// length 2, the first push makes length 3; the second pops, composes and pushes back, so
		/// the length stays 3.
		/// </summary>
		private void pushUndo(UndoItem ui) {
			Array<UndoItem> undoBuffer=getUndoBuffer();
			if(undoBuffer.Length>undoGroupPosition) {
				UndoItem last;
				last=undoBuffer.pop();
				pushUndo(UndoItem.newCompose(last,ui));
			} else {
				getUndoBuffer().push(ui);
			}

		}

		private void undoDelete(int i,int j,int mode) {
			pushUndo(UndoItem.newDelete(i,j,mode));
		}

		private void undoInsert(int i,int j,int mode,AbstractBox b) {
			pushUndo(UndoItem.newInsert(i, j, mode,b));
		}

		private void markUndoGroup() {
			undoGroupPosition=getUndoBuffer().Length;
		}

		/// <summary>
		/// Clearing redo happens on every call in normal state, including the call from
		/// markUndoGroup.
		/// </summary>
		private Array<UndoItem> getUndoBuffer() {
			if(undoState==UndoState.UNDO_NORMAL)
				redoBuffer=new Array<UndoItem>();
			if(undoState==UndoState.UNDO_UNDO)
				return redoBuffer;
			return undoBuffer;
		}

		/// <summary>
		/// Plays the item with state UNDO_UNDO, so the edits it makes push their inverses onto
		/// redoBuffer as one group.
		/// </summary>
		public void undo() {
			if(undoBuffer.Length==0) return;
			UndoItem u=undoBuffer.pop();
			undoState=UndoState.UNDO_UNDO;
			beginModificationGroup();
			u.play(this);
			endModificationGroup();
			undoState=UndoState.UNDO_NORMAL;
		}

		/// <summary>
		/// UNDO_REDO sends the inverses back to undoBuffer and leaves the remaining redo items
		/// intact.
		/// </summary>
		public void redo() {
			if(redoBuffer.Length==0) return;
			UndoItem u=redoBuffer.pop();
			undoState=UndoState.UNDO_REDO;
			beginModificationGroup();
			u.play(this);
			endModificationGroup();
			undoState=UndoState.UNDO_NORMAL;
		}

		/// <summary>
		/// Does nothing when no range is selected.
		/// </summary>
		public void copy() {
			if(caretLength==0) {
			} else {
				copyBuffer=getSelection().getSelectionBox();
				raiseClipboardChanged();
			}
		}

		/// <summary>
		/// PASTE_REASON makes the pasted content replace the selection instead of taking it back
		/// in.
		/// </summary>
		public void paste() {
			if(copyBuffer!=null)
				insertBox(copyBuffer.cloneBox(),PASTE_REASON,0);
		}

		public void cut() {
			copy();
			deleteSelection();
		}

		/// <summary>
		/// With shift, the anchor caretBegin+caretLength is kept: caret 4 with length 2 gives
		/// setCaret(0,6).
		/// </summary>
		public void setHome(bool shift) {
			if(shift) {
				setCaret(0,caretBegin+caretLength);//Sets caret begin to 0, keeping the old caret begin as the end
			} else {
				setCaret(0,0);
			}
		}

		/// <summary>
		/// The last position is count-1. With shift the anchor is kept: count 10 with anchor 3
		/// gives setCaret(9,-6).
		/// </summary>
		public void setEnd(bool shift) {
			int x=BoxUtils.getAllPositions(box)-1;
			if(shift) {
				setCaret(x,caretBegin+caretLength-x);
			} else {
				setCaret(x,0);
			}
		}

		
		/// <summary>
		/// Without a range, the selection is extended one step. The range is then flipped so the
		/// anchor becomes the moving end, and it is deleted only if it spans exactly one position;
		/// a wider step is left selected.
		/// </summary>
		public void delete(int x) { //x can be 1 or -1
			if(caretLength!=0) {
				deleteSelection();
			} else {
				int pos=caretBegin;
				moveCaret(x,true);
				if(pos==caretBegin) {
					return;
				}
				setCaret(caretBegin+caretLength,-caretLength);
				AbstractSelection s=getSelection();
				if(s.getEndPosition()-s.getBeginPosition()!=1) {
					return;
				}
				deleteSelection();
			}
		}

		public void mousePressed(int x,int y) {
			needsRecalc();
			int position=BoxUtils.getPositionFromPoint(box,false,
				Point.newPoint0(x,y));
			setCaret(position,0);
		}

		public int getPositionFromPoint(int x,int y) {
			needsRecalc();
			int position=BoxUtils.getPositionFromPoint(box,false,
				Point.newPoint0(x,y));
			return position;
		}

		/// <summary>
		/// A negative result from BoxUtils.moveUp means no target, and the caret is left unchanged.
		/// </summary>
		public void moveUp(bool up,bool shift) {
			needsRecalc();
			int newPos=BoxUtils.moveUp(box,caretBegin,up,false);
			if(newPos>=0) {
				if(shift) {
					int end=caretBegin+caretLength;
					setCaret(newPos,end-newPos);
				} else {
					setCaret(newPos,0);
				}
			}
		}

		/// <summary>
		/// Serializes in WRITE_MODE with this model as the default styles provider, then maps the
		/// result to standard MathML.
		/// </summary>
		public Xml getBoxXml(AbstractBox b) {
			Serializer s=new Serializer();
			s.setDefaultStylesProvider(this);
			s.setMode(Serializer.WRITE_MODE);
			Xml xml=s.toXml(b);
			xml=standardMathML.formulaToStandard(xml);
			return xml;
		}

		/// <summary>
		/// Maps to the internal form before reading, the reverse of getBoxXml.
		/// </summary>
		public AbstractBox getBoxFromXml(Xml xml) {
			Serializer s=new Serializer();
			s.setDefaultStylesProvider(this);
			s.setMode(Serializer.READ_MODE);
			xml=standardMathML.standardToFormula(xml);
			return s.fromXml(xml);
		}

		public Xml getXml() {
			return getBoxXml(getBox());
		}

		/// <summary>
		/// Replaces the whole formula, which clears the undo history, and places the caret at the
		/// last position.
		/// </summary>
		public void setXml(Xml xml) {
			AbstractBox b=getBoxFromXml(xml);
			setBox(b);
			setEnd(false);
		}

		/// <summary>
		/// A plain space is replaced by char code 160. Reason 0 is INSERT_REASON, and an offset of
		/// 1 leaves the caret after the character.
		/// </summary>
		public void insertChar(String character) {
			//Check nbsp insert
			if(character.Equals(""+' '))
			{
				character=com.belrabex.std.Std.fromCharCode(160);
			}
			TextBox t2=new TextBox();
			t2.setText(character);
			BoxUtils.initBox(t2);
			insertBox(t2,0,1);
		}

		/// <summary>
		/// Each character goes through insertChar, so each one is its own modification group.
		/// </summary>
		public void insertText(String text) {
			int n=text.Length;
			for(int i=0;i<n;i++) {
				insertChar(""+text[i]);
			}
		}

		public void insertXml(Xml xml,int caretOffset) {
			insertBox(getBoxFromXml(xml),0,caretOffset);
		}

		public void insertMathML(String mathml,int caretOffset) {
			insertXml(WXmlUtils.parseXML(mathml),caretOffset);
		}

		//////////////////////////////////////////////
		//////////////////////////////////////////////
		//////////////////////////////////////////////

		public BoxStyle getDefaultStyle(AbstractBox b) {
			// A style per box from its tag and its role in the parent. sub/sup/subsup raise the
			// script level by one, and mi is italic while other tags are upright, non-bold. Limits
			// of munder/mover/munderover, the mroot index, and the parts of a non-display mfrac
			// get level 1. Parts of a display mfrac become non-display, so a fraction nested
			// inside one has smaller parts.
			String a=BoxUtils.getTag(b);
			BoxStyle m=defaultStyles.cloneStyle();
			if(a.Equals("sub") || a.Equals("sup") || a.Equals("subsup"))
				m.setScriptLevel(1);
			if(a.Equals("mi")) {
				m.setFlag(BoxStyle.ITALIC_FLAG,true);
				m.setFlag(BoxStyle.BOLD_FLAG,false);
			}else{
				m.setFlag(BoxStyle.ITALIC_FLAG,false);
				m.setFlag(BoxStyle.BOLD_FLAG,false);
			}

			AbstractBox parent=b.getParent();
			if(parent!=null) {
				bool subsup=false;
				a=BoxUtils.getTag(parent);
				if(a.Equals("munder")) {
					subsup=b.childPos==1;
				}
				if(a.Equals("mover")) {
					subsup=b.childPos==0;
				}
				if(a.Equals("munderover")) {
					subsup=b.childPos==0 || b.childPos==2;
				}
				if(a.Equals("mroot")) {
					subsup=b.childPos==0;
				}
				if(a.Equals("mfrac")) {
					if(parent.actualStyles!=null) {
						subsup=!parent.actualStyles.getDisplayStyle();
						if(!subsup) m.setDisplayStyle(false);
					}
				}
				if(subsup)
					m.setScriptLevel(1);
			}

			return m;
		}

		/////////////////////////////////////////
		/////////////////////////////////////////
		/////////////////////////////////////////
		public void beginModificationGroup() {
			// Starting a group resets the merge point for pushUndo and, in normal state, clears
			// redo.
			markUndoGroup();
		}

		public void endModificationGroup() {
		}

		/// <summary>
		/// A null box with STYLES_REASON removes the selection and reinserts it with style.
		/// </summary>
		public void setSelectionStyle(BoxStyle style) {
			beginModificationGroup();

			insertBoxImpl(null,STYLES_REASON,0,null,style);

			endModificationGroup();
		}

		//////////////////////////////////////////////
		//////////////////////////////////////////////
		//////////////////////////////////////////////
		private void raiseCaretPositionChanged() {
			caretPositionChanged=true;
			currentStyles=null;
			currentActualStyles=null;
		}

		private void raiseContentChanged() {
			contentChanged=true;
		}

		private void raiseClipboardChanged() {
			clipboardChanged=true;
		}

		private void raiseStyleChanged() {
			styleChanged=true;
		}

		/// <summary>
		/// Callers clear the flags once they have acted on them.
		/// </summary>
		public void resetStates() {
			contentChanged=false;
			caretPositionChanged=false;
			clipboardChanged=false;
			styleChanged=false;
		}

		public bool isContentChanged() {
			return contentChanged;
		}

		public bool isCaretPositionChanged() {
			return caretPositionChanged;
		}

		public bool isClipboardChanged() {
			return clipboardChanged;
		}

		public bool isStyleChanged() {
			return styleChanged;
		}

		/// <summary>
		/// Returns true when the key was consumed. Ctrl plus the letter codes handles undo, redo,
		/// copy, paste and cut, and Ctrl plus '1'..'7' (48+n) handles matrix actions and path
		/// printing. Matrix actions other than the first report false when the caret is not in a
		/// matrix.
		/// </summary>
		public bool handleKeyEvent(int keyCode,bool shiftKey,bool ctrlKey) {
			bool preventDefault=true;
			if(keyCode==39)
				moveCaret(1,shiftKey);
			else if(keyCode==37)
				moveCaret(-1,shiftKey);
			else if(keyCode==38)
				moveUp(true,shiftKey);
			else if(keyCode==40)
				moveUp(false,shiftKey);
			else if(keyCode==8)
				delete(-1);
			else if(keyCode==127)
				delete(1);
			else if(keyCode==36)
				setHome(shiftKey);
			else if(keyCode==35)
				setEnd(shiftKey);
			else if(keyCode==90 && ctrlKey)
				undo();
			else if(keyCode==89 && ctrlKey)
				redo();
			else if(keyCode==67 && ctrlKey)
				copy();
			else if(keyCode==86 && ctrlKey)
				paste();
			else if(keyCode==88 && ctrlKey)
				cut();
			else if(keyCode==48+1 && ctrlKey)
				prependRow();
			else if(keyCode==48+2 && ctrlKey)
				preventDefault=appendRow();
			else if(keyCode==48+3 && ctrlKey)
				preventDefault=prependColumn();
			else if(keyCode==48+4 && ctrlKey)
				preventDefault=appendColumn();
			else if(keyCode==48+5 && ctrlKey)
				preventDefault=removeRow();
			else if(keyCode==48+6 && ctrlKey)
				preventDefault=removeColumn();
			else if(keyCode==48+7 && ctrlKey)
				testGetPathsOfBoxes();
			else
				preventDefault=false;
			return preventDefault;
		}

		public void invalidateAll() {
			BoxUtils.invalidateAll(box);
		}

		/// <summary>
		/// An empty formula has a single caret position.
		/// </summary>
		public bool isEmpty() {
			return BoxUtils.getAllPositions(box)==1;
		}

		//////////////////////////////
		//////////////////////////////
		//////////////////////////////
		/**
		 * Sets font bold (should be called "strong" for compatibility with mathml tags)
		 */
		public void setBold() {
			setFlag(BoxStyle.BOLD_FLAG);
		}

		/**
		 * Sets font italic
		 */
		public void setItalic() {
			setFlag(BoxStyle.ITALIC_FLAG);
		}

		/// <summary>
		/// "inherit" is matched case-insensitively. The style is applied to the whole tree, not to
		/// the selection.
		/// </summary>
		public void setFontFamily(String str) {
			BoxStyle bs=new BoxStyle();
			if(str.ToLower().Equals("inherit")) {
				bs.setFlag(BoxStyle.REMOVE_FONT_FAMILY_FLAG,false);
			} else {
				bs.setFontFamily(str);
			}
			setGlobalStyle(bs);
		}

		/// <summary>
		/// A negative size takes the flag path instead of setting a size.
		/// </summary>
		public void setFontSize(int i) {
			BoxStyle bs=new BoxStyle();
			if(i<0) {
				bs.setFlag(BoxStyle.REMOVE_PIXELS_SIZE_FLAG,false);
			} else {
				bs.setFontSize(i);
			}
			setGlobalStyle(bs);
		}

		/// <summary>
		/// With a range, the color is applied to the selection through setSelectionStyle; in both
		/// cases it is merged into the insertion style for subsequent typing.
		/// </summary>
		public void setColor(String str) {
			BoxStyle bs;
			if(caretLength!=0) {
				bs=new BoxStyle();
				bs.setColor(CSSUtils.colorToInt(str));
				setSelectionStyle(bs);
				appendCurrentStyles(bs);
			} else {
				bs=new BoxStyle();
				bs.setColor(CSSUtils.colorToInt(str));
				appendCurrentStyles(bs);
			}
		}

		/// <summary>
		/// If italic is set explicitly in the mask, the remove flag is toggled. Otherwise italic is
		/// first forced true in the current styles, so setFlag reads true and writes italic false.
		/// </summary>
		public void setAutoItalic() {
			if(getCurrentStyles().isFlagMask(BoxStyle.ITALIC_FLAG))
			{
				setFlag(BoxStyle.REMOVE_ITALIC_FLAG);
			}
			else
			{
				getCurrentStyles().setFlag(BoxStyle.ITALIC_FLAG,true);
				setFlag(BoxStyle.ITALIC_FLAG);
			}
		}



		/// <summary>
		/// Toggles the flag relative to its value in the current insertion style.
		/// </summary>
		private void setFlag(int flag) {
			bool value;
			BoxStyle bs;
			if(caretLength!=0) {
				value=getCurrentStyles().isFlag(flag);
				bs=new BoxStyle();
				bs.setFlag(flag,!value);
				setSelectionStyle(bs);
				appendCurrentStyles(bs);
			} else {
				value=getCurrentStyles().isFlag(flag);
				bs=new BoxStyle();
				bs.setFlag(flag,!value);
				appendCurrentStyles(bs);
			}
		}

		/// <summary>
		/// Applies bs at the root, refreshes styles and clears both style caches so they are
		/// rebuilt.
		/// </summary>
		private void setGlobalStyle(BoxStyleInterface bs) {
			beginModificationGroup();
			box.setStyles(bs,true,true);
			updateStyles(box);
			raiseContentChanged();
			currentStyles=null;
			currentActualStyles=null;
			raiseStyleChanged();
			endModificationGroup();
		}

		public bool canUndo() {
			return undoBuffer.Length>0;
		}

		public bool canRedo() {
			return redoBuffer.Length>0;
		}

		public bool canPaste() {
			return copyBuffer!=null;
		}

		public bool canCopyOrCut() {
			return caretLength!=0;
		}

		/// <summary>
		/// getCurrentBox is null while a range is selected.
		/// </summary>
		public Array<BoxInfo> getPathsOfBoxes() {
			return BoxUtils.getPathsOfBoxes(getCurrentBox());
		}

		private void testGetPathsOfBoxes() {
			Array<BoxInfo> ab=getPathsOfBoxes();
			for(int i=0;i<ab.Length;i++) {
				Console.WriteLine(ab[i].tagName);
			}
		}

		public bool prependRow() {
			return matrixAction("insertRow",0,0);
		}

		/// <summary>
		/// dx=1 targets the row after the caret's row; appendColumn uses dy=1 in the same way.
		/// </summary>
		public bool appendRow() {
			return matrixAction("insertRow",1,0);
		}

		public bool prependColumn() {
			return matrixAction("insertColumn",0,0);
		}

		public bool appendColumn() {
			return matrixAction("insertColumn",0,1);
		}

		public bool removeRow() {
			return matrixAction("removeRow",0,0);
		}

		public bool removeColumn() {
			return matrixAction("removeColumn",0,0);
		}

		/// <summary>
		/// findMatrix gives the matrix and the caret's row and column, or null, in which case
		/// nothing changes and false is returned. Inserts place a new 1-wide row or column at a
		/// zero-length selection there; removals select one row or column and delete it. Indices
		/// past the new size step back by one, so removing the last of 3 rows moves from row 2 to
		/// row 1 before the caret goes inside that cell.
		/// </summary>
		public bool matrixAction(String maction,int dx,int dy) {
			object[] path=MatrixBox.findMatrix(box,caretBegin);
			if(path!=null) {
				beginModificationGroup();
				MatrixBox mat=(MatrixBox)path[0];
				int nfila=(int)path[1];
				int ncolumna=(int)path[2];
				nfila+=dx;
				ncolumna+=dy;
				if(maction.Equals("insertRow")) {
					AbstractBox mb=mat.newBox(1,mat.columnes);
					AbstractSelection sel=mat.selectRow(nfila,0);
					setSelection(sel);
					insertBox(mb,0,0);

				}
				if(maction.Equals("insertColumn")) {
					AbstractBox mb=mat.newBox(mat.files,1);
					AbstractSelection sel=mat.selectColumn(ncolumna,0);
					setSelection(sel);
					insertBox(mb,0,0);
				}
				if(maction.Equals("removeRow")) {
					AbstractSelection sel=mat.selectRow(nfila,1);
					setSelection(sel);
					deleteSelection();
				}
				if(maction.Equals("removeColumn")) {
					AbstractSelection sel=mat.selectColumn(ncolumna,1);
					setSelection(sel);
					deleteSelection();
				}
				if(nfila>=mat.files) nfila--;
				if(ncolumna>=mat.columnes) ncolumna--;
				AbstractBox b=mat.getCell(nfila,ncolumna);
				BoxPosition r=BoxPosition.findInside(b,1);
				setCaret(r.getPosition(),0);
				endModificationGroup();
				raiseContentChanged();
				return true;
			} else {
				return false;
			}
		}

		/// <summary>
		/// Leaves the box itself untouched.
		/// </summary>
		public void reset0() {
			caretBegin=0;
			caretLength=0;
			caretMode=0;
			undoBuffer=new Array<UndoItem>();
			redoBuffer=new Array<UndoItem>();
			undoState=UndoState.UNDO_NORMAL;
			undoGroupPosition=0;
			currentActualStyles=null;
			currentStyles=null;
		}

		public void reset() {
			setBox(new TokensBox());
		}

		/// <summary>
		/// Throws instead of recalculating, since layout needs a GraphicsContext.
		/// </summary>
		private void needsRecalc() {
			if(isRecalcNeeded())
 {				throw new com.belrabex.std.Error("Formula needs recalc.");
}
}

public bool isRecalcNeeded() {
			return !box.isCalcValid;
		}
		//		////////////////////////////////////////////////////////////
		//		////////////////////////////////////////////////////////////
		public BoxStyleInterface getDefaultStyles() {
			return defaultStyles;
		}

		public void setDefaultStyles(BoxStyleInterface styles) {
			defaultStyles=BoxStyle.newBoxStyle(styles);
		}

		public BoxStyleInterface getDesiredDefaultStyles() {
			return originalDefaultStyles;
		}

		public BoxStyle getCurrentStyles() {
			updateCurrentStyles();
			return currentStyles;
		}

		/// <summary>
		/// Always the right end of the selection: begin 3 with length 4 gives 7, and begin 7 with
		/// length -4 gives 7.
		/// </summary>
		private int getPositionForStyles() {
			int position;
			if(caretLength>0)
				position=caretBegin+caretLength;
			else
				position=caretBegin;
			return position;
		}

		/// <summary>
		/// raiseCaretPositionChanged nulls currentStyles, so the joined style is assigned again
		/// after it.
		/// </summary>
		public void appendCurrentStyles(BoxStyle styles) {
			BoxStyle cs=getCurrentStyles();
			BoxStyle s=BoxStyle.join(cs,styles);
			currentStyles=s;
			raiseCaretPositionChanged();
			currentStyles=s;
		}

		/// <summary>
		/// Computes the style only when the cache is empty, and marks the derived actual style
		/// stale.
		/// </summary>
		private void updateCurrentStyles() {
			if(currentStyles!=null) return;
			InsertBox ib=new InsertBox(this);
			currentStyles=ib.getCurrentInsertStyle(getBox(),getPositionForStyles()).cloneStyle();
			currentActualStyles=null;
		}

		public BoxStyle getCurrentActualStyles() {
			updateCurrentActualStyles();
			return currentActualStyles;
		}
		/// <summary>
		/// Falls back to the root when no box is found at the position.
		/// </summary>
		private void updateCurrentActualStyles() {
			updateCurrentStyles();
			InsertBox ib=new InsertBox(this);
			AbstractBox box=getBox();
			AbstractBox c=ib.getCurrentInsertStyleBox(box,getPositionForStyles());
			if(c==null) c=box;
			BoxStyle defStyle=getDefaultStyle(c);
			currentActualStyles=BoxStyle.join(defStyle,currentStyles);
		}
	}
}
