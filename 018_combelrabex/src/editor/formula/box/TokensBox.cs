/*
 * Horizontal row of boxes, written as mrow. onCalc places the children left to right on one
 * baseline; an empty row is sized like an "x" and painted as a square. Caret positions lie between
 * children, and gaps next to argument ActionBoxes are not editable. trimChildren flattens nested
 * rows into this one and carries their styles onto the moved children. Script offsets come from
 * the children, and a lone child's stretchy width comes from the parent.
 */
using System;
using com.belrabex.std;
using com.belrabex.common;
        using com.belrabex.editor.formula;
        using com.belrabex.editor.formula.box;

namespace com.belrabex.editor.formula.box
{
	public class TokensBox : SelectableBox
	{
		public TokensBox() : base()
		{}
		
		public static TokensBox newTokensBox0(AbstractBox b) 
        {
			TokensBox tb = new TokensBox();
			tb.appendBox(b);
			return tb;
		}
		
		public override void  onPaint(GraphicsContext gc)
        {
			if(getCount() == 0) {
                //For an empty box we draw a square.
				BoxUtils.drawBoxRectangle(gc, this, 0, gc.getLength(0.2), 0, gc.getLength(0.05));
			}
		}
		
		public override void  onCalc(GraphicsContext gc)
        {
			if(this.getCount() == 0) {
		//is necessary to calc the height, baseline and width of the member
		//so that it is possible to position the cursor
                //Empty boxes use a simple 'x' as an approximation of their size.
                width = gc.getWidth("x");
		height = gc.getHeight("x");
		baseline = gc.getBaseline("x");
	}else {
				ArrayInt baselinesList = new ArrayInt();
				// Each child's x is the sum of the widths before it.
				width = 0;
				for(int i = 0; i < getCount(); i++) {
					baselinesList[i] = 0;
					getChild(i).x = width;
					width += getChild(i).width;
				}
				BoxUtils.onCalcHelper(gc, this, baselinesList);
			}
		}
		
		public override bool onPostCalc(GraphicsContext gc) 
        {
			return false;
		}
		
		public override int getLocalPositions() 
        {
			// n children leave n + 1 caret gaps.
			return getCount() + 1;
		}
		
		public override int getLocalPositionsBefore(int n) 
        {
			return n + 1;
		}
		
		public override AbstractSelection getSelection(int x0, int x1, AbstractSelection left, AbstractSelection right) 
        {
			return TokensSelection.newTokensSelection0(this, x0, x1, left, right);
		}
		
		public override bool isEditableLocalPosition(int x, bool selection) 
        {
			int len = getCount();
			if(len == 0) {
				return true;
			}else if(x == 0) {
				// At either end only the one neighbour must not be an argument; inside the row,
				// neither neighbour may be.
				return !isArgument(0);
			}else if(x == len) {
				return !isArgument(len - 1);
			}else {
				// text on both sides
				return !isArgument(x - 1) && !isArgument(x);
			}
		}
		
		private bool isArgument(int x) 
        {
			AbstractBox b = getChild(x);
			// Only ActionBoxes whose actiontype equals ACTIONTYPE_ARGUMENT count as arguments.
			if(b is ActionBox) {
				ActionBox ab = ((ActionBox) b);
				return ab.actiontype.Equals(ActionBox.ACTIONTYPE_ARGUMENT);
			}else return false;
		}
		
		public override Array<Rectangle> getSelectionRectangles(int x0, int x1)
        {
			Array<Rectangle> r = new Array<Rectangle>();
			// A lone caret in a single-position row becomes a centred 1-pixel line. Example: width
			// 11 gives ceil(5.5) - 1 = 5.
			if(x0 == x1 && x0 == 0 && allPositions == 1) {
				int w = (int)Math.Ceiling(System.Convert.ToDouble(width)/ 2) - 1;
				r.push(Rectangle.newRectangle0(w, 2, 1, this.height - 3));
				return r;
			}else {
				// The rectangle starts after the children before x0 and covers children x0 to x1 -
				// 1. A collapsed range is 1 pixel wide.
				int x = 0;
				for(int i = 0; i < x0; i++)
                {
					x += getChild(i).width;
				}
				
				int width2;
				if(x0 == x1)
					width2 = 1;
				else {
					width2 = 0;
					for(int i = x0; i < x1; i++) {
						width2 += getChild(i).width;
					}
				}
				r[0] = Rectangle.newRectangle0(x, 0, width2, this.height);
				return r;
			}
		}
		
		public override void  trimChildren() 
        {
			/* We have to iterate through the children and search for tokensboxes inside this box.
			* It moves children of those tokensboxes inside this tokensbox and removes
			* empty token boxes.
			*/
			int count = getCount();
			int i = 0;
			while(i < count) {
				AbstractBox child = getChild(i);
				if(child is TokensBox) {
					// The nested row is removed and its children are inserted at the same index.
					// count grows by innerCount - 1, and i steps back so the first inserted child
					// is checked again, which flattens deeper nesting. Example: [a, T(b, c), d]
					// becomes [a, b, c, d].
					delete(i, 1);
					
					int innerCount = child.getCount();
					for(int j = 0; j < innerCount; j++)
                    {
						AbstractBox innerChild = child.getChild(j);
						// Must merge styles first to keep them always when removed.
						innerChild.styles = BoxStyle.join(child.styles, innerChild.styles);
						innerChild.notifyStylesChanged();
						insertBox(i + j, innerChild);
					}
					count += -1 + innerCount;
					i--;
				}
				i++;
			}
		}
		
		public override void  onSerialize(Serializer s) 
        {
			s.beginTagQFirst();
			s.beginTagQ(this, "mrow", 1, 1);
			s.beginTagQ(this, "mstyle", 1, 0);
			s.beginTagQLast(this);
			s.serializeChildren(this);
			s.endTagQ();
		}
		
		public override void onCloneBox(AbstractBox b) 
        {
            base.onCloneBox(b);
		}
		
		public override AbstractBox cloneBox()
		{
			TokensBox tb = new TokensBox();
			onCloneBox(tb);
			return tb;
		}
		
		public override int getBoxOffset(GraphicsContext gc, int bd) 
        {
			if(getCount() > 0) {
				if(bd == 0 || bd == 1 || bd == 2 || bd == 3) {
					// Codes 0 to 3 come from the last child, the one next to any following script.
					// Code 7 takes the minimum over all children and code 5 the maximum. Empty
					// rows and other codes give 0.
					return getChild(getCount() - 1).getBoxOffset(gc, bd);
				}else if(bd == 7) {
					int max = 1073741824;
					for(int i = 0; i < getCount(); i++) {
						int o = getChild(i).getBoxOffset(gc, bd);
						if(o < max) max = o;
					}
					return max;
				}else if(bd == 5) {
					int max = -1073741824;
					for(int i = 0; i < getCount(); i++) {
						int o = getChild(i).getBoxOffset(gc, bd);
						if(o > max) max = o;
					}
					return max;
				}
			}
			return 0;
		}
		
		public override int getStretchyWidth(int pos) 
        {
			// A lone child at position 0 gets the parent's stretchy width for this row's slot.
			if(getCount() == 1 && pos == 0) return getParent().getStretchyWidth(childPos);
			else return base.getStretchyWidth(pos);
		}
	}
	
}
