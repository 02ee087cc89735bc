/*
 * Base node of the formula box tree. Each box keeps its children in order, and inserting, deleting
 * or replacing a child renumbers childPos, sets parent links, calls the trimChildren hook and
 * invalidates cached state. Three cached flags (positions, calc, styles) are cleared upward along
 * the parent chain, and each walk stops at the first box already invalid. Layout, painting,
 * styling, cloning and serialization are hooks that subclasses override; the base versions do
 * nothing or return neutral values.
 */
using System;
using com.belrabex.std;
namespace com.belrabex.editor.formula.box {
	public class AbstractBox {
		// dimensions of a box
		public const int BOX_DIMENSION_X_SUP = 0;
		public const int BOX_DIMENSION_Y_SUP = 1;
		public const int BOX_DIMENSION_X_SUB = 2;
		public const int BOX_DIMENSION_Y_SUB = 3;
		public const int BOX_DIMENSION_X_UNDER = 4;
		public const int BOX_DIMENSION_Y_UNDER = 5;
		public const int BOX_DIMENSION_X_OVER = 6;
		public const int BOX_DIMENSION_Y_OVER = 7;

		private Array<AbstractBox> children;
		public int x;
		public int y;
		public int width;
		public int height;
		public int baseline;
		public AbstractBox parent;
		public int childPos;
		/// <summary>
		/// Set while trimChildren runs, so that child changes made by trimChildren, which call
		/// updatePositions again, do not start it again.
		/// </summary>
		private bool noTrim;
		public BoxStyle styles;
		public BoxStyle actualStyles;

		public bool allPositionsValid;
		/// <summary>
		/// Sum of the children's allPositions as computed by validatePositions; a base box with no
		/// children gets 0.
		/// </summary>
		public int allPositions;
		public bool isCalcValid;
		public bool isStylesValid;
		public bool isStylesChanged;

		public AbstractBox() {
			children = new Array<AbstractBox>();
			styles = new BoxStyle();
			x = y = 0;
			noTrim = false;
			allPositionsValid = false;
			isCalcValid = false;
			// isStylesValid and allPositionsValid start false, so invalidating a new box stops at
			// that box instead of climbing.
			isStylesChanged = true;
		}

		public virtual void onCalc(GraphicsContext gc) {
		}

		public virtual bool onPostCalc(GraphicsContext gc) {
			return false;
		}

		public virtual void onStyle() {
		}

		public virtual void onPaint(GraphicsContext gc) {
		}

		public virtual void insertBox(int i, AbstractBox b) {
			b.isStylesChanged = true;
			children.insert(i, b);
			updatePositions();
		}

		/// <summary>
		/// Removed children are detached (parent null, childPos 0) and returned; with [a,b,c,d],
		/// delete(1,2) returns [b,c] and d becomes childPos 1.
		/// </summary>
		public Array<AbstractBox> delete(int i, int len) {
			Array<AbstractBox> array = children.splice(i, len);
			Iterator<AbstractBox> it = array.iterator();
			while (it.hasNext()) {
				AbstractBox child = it.next();
				child.childPos = 0;
				child.parent = null;
			}
			updatePositions();
			return array;
		}

		/// <summary>
		/// The old box is detached and returned; newBox gets its parent and position through
		/// updatePositions.
		/// </summary>
		public virtual AbstractBox replace(int i, AbstractBox newBox) {
			newBox.isStylesChanged = true;
			AbstractBox oldBox = getChild(i);
			children.splice(i, 1);
			children.insert(i, newBox);
			oldBox.childPos = 0;
			oldBox.parent = null;
			updatePositions();
			return oldBox;
		}

		public virtual void appendBox(AbstractBox b) {
			insertBox(getCount(), b);
		}

		/// <summary>
		/// Renumbering comes before trimChildren so the hook sees correct positions; invalidate
		/// then climbs from this box to the root.
		/// </summary>
		private void updatePositions() {
			for (int i = 0; i < children.Length; i++) {
				children[i].childPos = i;
				children[i].parent = this;
			}
			if (!noTrim) {
				noTrim = true;
				trimChildren();
				noTrim = false;
			}
			invalidate();
		}

		public virtual int getCount() {
			return children.Length;
		}

		public virtual AbstractBox getChild(int i) {
			return children[i];
		}

		/// <summary>
		/// Example: height 20 and baseline 14 give 6.
		/// </summary>
		public virtual int underBaseline() {
			return height - baseline;
		}

		public virtual AbstractBox getParent() {
			return parent;
		}

		public virtual void onSerialize(Serializer s) {
			s.serializeChildren(this);
		}

		public virtual void notifyChange() {
		}

		public virtual void trimChildren() {
		}

		/// <summary>
		/// Copies geometry and childPos, then appends a clone of each child; appendBox renumbers
		/// the clones inside b. This relies on each child's cloneBox, which returns null in the
		/// base class.
		/// </summary>
		public virtual void onCloneBox(AbstractBox b) {
			b.x = x;
			b.y = y;
			b.width = width;
			b.height = height;
			b.baseline = baseline;
			b.childPos = childPos;
			BoxUtils.copyAttributes(this, b);
			BoxUtils.copyStyles(this, b);
			int i = 0;
			int l = getCount();
			while (i < l) {
				b.appendBox(getChild(i).cloneBox());
				i++;
			}
		}

		public virtual AbstractBox cloneBox() {
			return null;
		}

		/// <summary>
		/// The root gives 0 and its direct child gives 1.
		/// </summary>
		public virtual int getDepth() {
			int d = 0;
			AbstractBox p = getParent();
			while (p != null) {
				p = p.getParent();
				d++;
			}
			return d;
		}

		/// <summary>
		/// Children are validated before their parent, so a valid box never has an invalid
		/// descendant; this is what lets the invalidate walks stop early.
		/// </summary>
		public virtual void validatePositions() {
			if (allPositionsValid) return;
			allPositions = 0;
			for (int i = 0; i < getCount(); i++) {
				AbstractBox d = getChild(i);
				d.validatePositions();
				allPositions += d.allPositions;
			}
			allPositionsValid = true;
		}

		// invalidation
		public virtual void invalidate() {
			invalidateAllPositions();
			invalidateCalc();
			invalidateStyles();
		}

		/// <summary>
		/// Stops at the first invalid box, because its ancestors are already invalid by that rule.
		/// </summary>
		public virtual void invalidateAllPositions() {
			if (!allPositionsValid) return;
			allPositionsValid = false;
			if (getParent() != null) getParent().invalidateAllPositions();
		}

		public virtual void invalidateCalc() {
			if (!isCalcValid) return;
			isCalcValid = false;
			if (getParent() != null) getParent().invalidateCalc();
		}

		public virtual void invalidateStyles() {
			if (!isStylesValid) return;
			isStylesValid = false;
			if (getParent() != null) getParent().invalidateStyles();
		}

		/// <summary>
		/// force only swaps the argument order of BoxStyle.join; with rec the same styles go to
		/// every descendant, each of which invalidates up to the root again.
		/// </summary>
		public virtual void setStyles(BoxStyleInterface styles, bool force, bool rec) {
			if (force) {
				this.styles = BoxStyle.join(this.styles, styles);
			} else {
				this.styles = BoxStyle.join(styles, this.styles);
			}
			// propagate to children.
			if (rec) {
				for (int j = 0; j < this.getCount(); j++) this.getChild(j).setStyles(styles, force, rec);
			}
			notifyStylesChanged();
		}

		public void notifyStylesChanged() {
			isStylesChanged = true;
			invalidateStyles();
			invalidateCalc();
		}

		public virtual int getStretchyWidth(int pos) {
			return getChild(pos).width;
		}

		public virtual SelectableBox getSelectableBox() {
			return null;
		}

		/// <summary>
		/// The base class returns 0 for any dimension index.
		/// </summary>
		public virtual int getBoxOffset(GraphicsContext gc, int boxDimension) {
			return 0;
		}
	}

}
