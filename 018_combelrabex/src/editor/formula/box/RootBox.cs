/*
 * Lays out and paints a radical: a square root, or an n-th root where child 0 is the index and
 * child 1 the radicand. onCalc sizes the root sign from the radicand's height and positions the
 * children. It stores leftWidth, rootCharHeight and epsilon, which onPaint reads later to draw the
 * stretched sign and the bar above the radicand. onSerialize chooses msqrt or mroot from type and
 * writes the children in reverse order.
 */
using System;
using com.belrabex.std;
using com.belrabex.common;
        using com.belrabex.editor.formula;
        using com.belrabex.editor.formula.box;

namespace com.belrabex.editor.formula.box
{
	public class RootBox : AbstractBox
	{
		public static int SQRT = 0;
		public static int NROOT = 1;
		
		private int leftWidth;
		private int rootCharHeight;
		private int epsilon;
		public static bool old = true;
		
		public int type;
		
		public RootBox() : base()
		{}
		
		public override void  onCalc(GraphicsContext gc) 
        {
			// cn is the radicand index: 0 for SQRT and 1 for NROOT, because child 0 then holds the
			// index.
			int cn = type == SQRT?0:1;
			
			this.epsilon = gc.getLength(0.1);
			int charWidth = gc.getWidth(Std.fromCharCode(WCharacter.ROOT));
			this.leftWidth = charWidth;
			
			if (this.type == NROOT) {
				// The index may overlap 60% of the sign's width. Example: leftWidth 10 and index
				// width 9 give diff = 9 - 6 = 3, so the left part grows to 13 and the index sits
				// at x 0. A narrower index is instead shifted right by -diff.
				int diff = this.getChild(0).width - (int)Math.Round(System.Convert.ToDouble(this.leftWidth) * 0.6);

				if (diff > 0) {
					this.leftWidth += diff;
					this.getChild(0).x = 0;
				}else 
					this.getChild(0).x = - diff;
			}
			
			// epsilon of padding goes on each side of the radicand, and the radicand starts one
			// epsilon after the sign.
			int insideWidth = this.getChild(cn).width + 2 * this.epsilon;
			
			this.width = this.leftWidth + insideWidth;
			this.getChild(cn).x = this.leftWidth + this.epsilon;    //Move inside a bit to the right
			
			/* Compute height of root char */
			ArrayInt baselinesList = new ArrayInt();
			this.rootCharHeight = new StretchyChar().getFitHeight(gc, charWidth, this.getChild(cn).height, WCharacter.ROOT, 2);
			
			if (this.type == RootBox.NROOT) {
				int verticalWidth = WInteger.min(this.rootCharHeight, gc.getHeight(Std.fromCharCode(WCharacter.ROOT_VERTICAL)));
				// Example: rootCharHeight 30 and verticalWidth 20 give topLine = round(0.6 * 19) +
				// 10 = 11 + 10 = 21.
				int topLine = (int)Math.Round(0.6 * (Convert.ToDouble(verticalWidth) - 1)) + (this.rootCharHeight - verticalWidth);
				
				
				/* Now, position the root carefully inside rootchar */
				int diffe = topLine - (this.rootCharHeight - this.getChild(cn).height);
				int internalBase = this.getChild(cn).baseline - diffe;
				
				/* The inside syntax tree must be aligned with the bottom of root char */
				int currentBase = internalBase + this.getChild(0).underBaseline();
				// The index entry is pushed before the radicand's 0, so the list follows child
				// order.
				baselinesList.push(-currentBase);
			}
			
			baselinesList.push(0); /* The inside syntax tree is aligned so the root char baseline */
			
			BoxUtils.onCalcHelper(gc, this, baselinesList);
			// Adds 2 * epsilon of space above the radicand for the bar that onPaint draws.
			BoxUtils.addTopMarginToChild(this, cn, 2 * this.epsilon);
		}
		
		public override void  onPaint(GraphicsContext gc) 
        {
			// This is the same radicand index as in onCalc, with the condition written the other
			// way round.
			int cn = type == RootBox.NROOT?1:0;
			
			// diff is how much taller the stretched sign is than the radicand. Both the sign and
			// the bar start diff above the radicand's y, and the bar runs from leftWidth to the
			// right edge.
			int diff = this.rootCharHeight - this.getChild(cn).height;
			StretchyChar f = new StretchyChar();
			
			/* Now, paint the root sign */
			f.draw(gc, WCharacter.ROOT, 0, this.getChild(cn).y - diff, this.rootCharHeight - epsilon, this.leftWidth, this.rootCharHeight);
			
			/* Finally, draw the line above the child */
			gc.drawHorizontalLine(1, this.leftWidth, this.getChild(cn).y - diff, this.width - this.leftWidth);
		}
		
		public override void  onSerialize(Serializer s) 
        {
			s.beginTagQFirst();
			// There is one beginTagQ call per candidate tag, bracketed by beginTagQFirst and
			// beginTagQLast. Each call's result is stored back into type.
			this.type = s.beginTagQ(this, "msqrt", this.type, RootBox.SQRT);
			this.type = s.beginTagQ(this, "mroot", this.type, RootBox.NROOT);
			s.beginTagQLast(this);
			s.serializeChildrenInverseOrder(this);
			s.endTagQ();
		}
		
		public override AbstractBox cloneBox()
		{
			RootBox rb = new RootBox();
			rb.type = this.type;
			onCloneBox(rb);
			return rb;
		}
	}
	
}
