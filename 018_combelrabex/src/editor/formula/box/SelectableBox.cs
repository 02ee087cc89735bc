/*
 * Base class for boxes that expose local caret positions between or around their children.
 * getLocalPositions gives how many there are, and getLocalPositionsBefore maps a child to the
 * positions before it. getChildFromLocalPosition inverts that mapping. validatePositions adds the
 * local count to the inherited total. The defaults give no positions and no selection, so
 * subclasses such as MatrixBox override them.
 */
using System;
using System.Runtime.Serialization.Formatters.Binary;
using com.belrabex.std;
using com.belrabex.common;
using com.belrabex.editor.formula;
using com.belrabex.editor.formula.box;

namespace com.belrabex.editor.formula.box
{
	public class SelectableBox:AbstractBox
	{
		
		public SelectableBox():base()
		{
		}
		
		public override com.belrabex.editor.formula.box.SelectableBox getSelectableBox()
		{
			return this;
		}

		public virtual int getLocalPositions()
		{
			return 0;
		}

		public virtual AbstractSelection getSelection(int x0, int x1, AbstractSelection left, AbstractSelection right)
		{
			return null;
		}

		public virtual bool isEditableLocalPosition(int x, bool selection)
		{
			return false;
		}

		public virtual BoxPosition getBoxPosition(int x)
		{
			if (x < 0 || x >= getLocalPositions())
			{
				// Valid positions run from 0 to getLocalPositions()-1.
				throw new Error("Invalid position");
			}
			return BoxPosition.newBoxPosition0(this, x);
		}

		public virtual int getLocalPositionsBefore(int child)
		{
			return 0;
		}

		/// <summary>
		/// With a positive inc, the position immediately before the child's first counted position
		/// is returned.
		/// </summary>
		public virtual int getLocalPositionFromChild(int child, int inc)
		{
			if (inc > 0)
				return getLocalPositionsBefore(child) - 1;
			else
				return getLocalPositionsBefore(child);
		}

		/// <summary>
		/// Starts from child x, clamped to the last child, then steps down while the mapped
		/// position is too high and up while it is too low. Returns -1 when no child maps exactly.
		/// Example for MatrixBox with inc 0 and x=3: child 3 maps to 4, child 2 maps to 3, so 2 is
		/// returned.
		/// </summary>
		public virtual int getChildFromLocalPosition(int x, int inc)
		{
			int c = x;
			int n = getCount();
			if (c >= n)
				c = n - 1;
			int p = getLocalPositionFromChild(c, inc);
			while (p > x && c >= 0)
			{
				--c;
				if (c >= 0)
					p = getLocalPositionFromChild(c, inc);
			}
			while (p < x && c < n)
			{
				++c;
				if (c < n)
					p = getLocalPositionFromChild(c, inc);
			}
			if (p == x)
				return c;
			else
				return -1;
		}

		public virtual Array<Rectangle> getSelectionRectangles(int x0, int x1)
		{
			return null;
		}

		public override void validatePositions()
		{
			if (allPositionsValid)
				return;
			base.validatePositions();
			// Runs only after the base computation, so the local positions are added once per
			// revalidation.
			allPositions += getLocalPositions();
		}
			
	}
}
