/*
 * A range of slots x0..x1 inside a box's child list, optionally flanked by partial selections
 * (left, right) in neighbouring boxes. Insertion splices a container's children in at x0, and
 * deletion clears the flanks before the range. Begin and end positions convert the local slots
 * into tree-wide positions by counting every position inside earlier children.
 */
using System.Runtime.Serialization.Formatters.Binary;
using com.belrabex.std;
using com.belrabex.common;
using com.belrabex.editor.formula;
using com.belrabex.editor.formula.box;

namespace com.belrabex.editor.formula.box
{
	public class TokensSelection:AbstractSelection
	{
		public SelectableBox box;
		
		public TokensSelection() : base()
		{
		}
		
		public static TokensSelection newTokensSelection0(TokensBox box, int x0, int x1, com.belrabex.editor.formula.box.AbstractSelection left, com.belrabex.editor.formula.box.AbstractSelection right)
		{
			TokensSelection res = new TokensSelection();
			res.box = box;
			res.x0 = x0;
			res.x1 = x1;
			res.left = left;
			res.right = right;
			return res;
		}

		public static TokensSelection newTokensSelection1(TextSelection sel)
		{
			return null;
		}

		public override void insertBox(AbstractBox b)
		{
			// Children are taken last-first and each inserted at x0, so they end up in their
			// original order. Each child's styles are joined with b's styles and then with a copy
			// of its own.
			int n = b.getCount();
			int originalCount = box.getCount();
			int i;
			for (i = 0; i < n; i++)
			{
				AbstractBox child = b.getChild(n - i - 1);
				BoxStyle style = child.styles.cloneStyle();
				child.styles.joinMe(b.styles);
				child.styles.joinMe(style);
				box.insertBox(x0, child);
			}
			// Selects exactly the inserted children.
			x1 = x0 + box.getCount() - originalCount;
			box.notifyChange();
		}

		public override bool deleteSelection(bool beforeInsert)
		{
			// Flanking partial selections are deleted before the local range.
			if (left != null) left.deleteSelection(beforeInsert);
			if (right != null) right.deleteSelection(beforeInsert);

			box.delete(x0, x1 - x0);
			x1 = x0;
			box.notifyChange();
			return true;
		}

		public override SelectableBox getBox()
		{
			return box;
		}

		/// <summary>
		/// Example: x0=2 with children holding 3 and 1 positions gives 4 + 2 + the box's offset
		/// from the top. There is one extra position per slot passed.
		/// </summary>
		public override int getBeginPosition()
		{
			if (left != null) return left.getBeginPosition();
			int n = 0, i;
			for (i = 0; i < x0; i++)
			{
				n += BoxUtils.getAllPositions(box.getChild(i));
			}
			return n + BoxUtils.getPositionToTop(this.box) + x0;
		}

		public override int getEndPosition()
		{
			if (right != null) return right.getEndPosition();
			int n = 0, i;
			for(i =  0; i < x1; ++i)
			{
				n += BoxUtils.getAllPositions(box.getChild(i));
			}
			return n + BoxUtils.getPositionToTop(this.box) + x1;
		}

		public override bool isEditable()
		{
			return box.isEditableLocalPosition(x0, false);
		}

		/// <summary>
		/// Partial flanks contribute their own extracted boxes at both ends, around clones of the
		/// selected children.
		/// </summary>
		public override AbstractBox getSelectionBox()
		{
			TokensBox tb = new TokensBox();
			if (left != null) tb.appendBox(left.getSelectionBox());
			for (int i = x0; i < x1; ++i)
				tb.appendBox(box.getChild(i).cloneBox());
			if (right != null) tb.appendBox(right.getSelectionBox());
			BoxUtils.copyStyles(this.box, tb);
			return tb;
		}
		
	}
}
