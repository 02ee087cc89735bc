/*
 * Selects cells of a MatrixBox as a rectangle and routes editing to it. mode 0 is a plain cell
 * range, 1 whole columns and 2 whole rows, matching selectColumn and selectRow. The factory widens
 * the range when a neighbouring partial selection exists. Deletion and insertion delegate to the
 * MatrixBox and update x1 and mode from the results.
 */
using System.Runtime.Serialization.Formatters.Binary;
using com.belrabex.std;
using com.belrabex.common;
using com.belrabex.editor.formula;
using com.belrabex.editor.formula.box;

namespace com.belrabex.editor.formula.box
{
	public class MatrixSelection:TokensSelection
	{
		public MatrixSelection():base()
		{
		}
		
		public static MatrixSelection newMatrixSelection0(MatrixBox box, int x0, int x1, int mode, AbstractSelection left, AbstractSelection right)
		{
			MatrixSelection res = new MatrixSelection();
			res.box = box;
			res.x0 = x0;
			res.x1 = x1;

			//Selects the whole matrix if there are selected any box of cut right or left.
			if (left != null)
			{
				// With a left partial selection, the range is widened by one cell on the left. If
				// that leaves a single cell, it is widened to the right as well, and when that
				// reaches the end, the whole matrix (0..count) is selected.
				res.x0--;
				if (right == null && res.x1 - res.x0 == 1)
				{
					res.x1++;
					if (res.x1 == box.getLocalPositions())
					{
						res.x0 = 0;
						res.x1--;
					}
				}
			}
			if (right != null)
			{
				res.x1++;
				if (left == null && (res.x1 - res.x0) == 1)
				{
					res.x0--;
					if (res.x0 == -1)
					{
						res.x0 = 0;
						res.x1 = box.getLocalPositions() - 1;
					}
				}
			}
			
			res.mode = mode;
			return res;
		}
		
		public override bool isEditable()
		{
			return false;
		}
		
		public override bool fillToLeft()
		{
			return false;
		}
		
		public override bool fillToRight()
		{
			return false;
		}

		public override bool deleteSelection(bool beforeInsert)
		{
			// Return codes: -1 means nothing deleted. -2 and -3 mean columns or rows were removed,
			// so the selection collapses and records that mode for the following insertion. Any
			// other value is the new end.
			int xend = ((MatrixBox) box).deleteFromPositions(x0, x1, mode, beforeInsert);
			if (xend == -1)
				return false;
			mode = 0;
			if (xend == -2)
			{
				mode = 1;
				this.x1 = this.x0;
				return true;
			}
			else
			if (xend == -3)
			{
				mode = 2;
				this.x1 = this.x0;
				return true;
			}
			{
				this.x1 = xend;
				return true;
			}
		}
		
		public override void insertBox(AbstractBox b)
		{
			// The inserted box must be a MatrixBox; the cast throws otherwise.
			this.x1 = ((MatrixBox) box).insertSubmatrix(x0, x1, mode, (MatrixBox)b);
		}

		public override AbstractBox getSelectionBox()
		{
			return ((MatrixBox) box).getSelectionBox(x0, x1);
		}

		public override bool keepSelectionAfterModification()
		{
			return true;
		}
	}
}
