/*
 * Base for a selection over a SelectableBox from position x0 to x1, linked to neighbouring
 * selections through left and right so that a selection spanning boxes forms a chain.
 * getRectangles collects rectangles from the left chain, this box and the right chain in that
 * order; fillToLeft and fillToRight extend the selection to the edges of the box.
 */
using System;
using com.belrabex.std;
namespace com.belrabex.editor.formula.box {
	public class AbstractSelection {
		public AbstractSelection left;
		public AbstractSelection right;
		public int x0;
		public int x1;
		public int mode;

		public AbstractSelection() {
			mode = 0;
		}

		public virtual void insertBox(AbstractBox box) {
		}
		public virtual bool deleteSelection(bool beforeInsert) {
			return false;
		}

		public virtual SelectableBox getBox() {
			return null;
		}
		public virtual bool isEditable() {
			return false;
		}

		public virtual int getBeginPosition() {
			return 0;
		}
		public virtual int getEndPosition() {
			return 0;
		}
		/// <summary>
		/// getBox returns null in the base class, so this works only in subclasses that return a
		/// box; local rectangles are moved by the box's absolute point from BoxUtils.getBoxPoint.
		/// </summary>
		public virtual Array<Rectangle> getRectangles() {
			Array<Rectangle> recs = new Array<Rectangle>();
			if (left != null) recs = recs.concat(left.getRectangles());
			Array<Rectangle> localRecs = getBox().getSelectionRectangles(x0, x1);
			Point boxPoint = BoxUtils.getBoxPoint(null, getBox());
			for (int i = 0; i < localRecs.Length; i++) {
				localRecs[i].x += boxPoint.x;
				localRecs[i].y += boxPoint.y;
			}
			recs = recs.concat(localRecs);
			if (right != null) recs = recs.concat(right.getRectangles());
			return recs;
		}
		public virtual bool fillToLeft() {
			if (right != null) right.fillToLeft();
			x0 = 0;
			return true;
		}
		public virtual bool fillToRight() {
			if (left != null) left.fillToRight();
			// The last valid position: a box with 5 local positions gives x1 = 4.
			x1 = (getBox().getLocalPositions() - 1);
			return true;
		}

		public virtual AbstractBox getSelectionBox() {
			return null;
		}

		public virtual bool keepSelectionAfterModification() {
			return false;
		}

		public virtual void setMode(int m) {
			mode = m;
		}

		public virtual int getMode() {
			return mode;
		}
	}

}
