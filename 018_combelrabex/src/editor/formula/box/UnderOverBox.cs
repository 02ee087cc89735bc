/*
 * Stacks under- and over-scripts around a central base, reusing SubSupBox's type codes. onCalc
 * centres the children with onVerticalAlignHelper, then closes up the stack using the base's
 * offsets 7 above and 5 below. The base is child 0 for UNDER and child 1 otherwise, and
 * serialization reorders the children through the order arrays.
 */
using com.belrabex.common;
using com.belrabex.std;
        using com.belrabex.editor.formula;
        using com.belrabex.editor.formula.box;

namespace com.belrabex.editor.formula.box
{
	public class UnderOverBox : SubSupBox
	{
		
		public static int UNDER = SubSupBox.SUB;
		
		public static int UNDER_OVER = SubSupBox.SUB_SUP;
		
		public static int OVER = SubSupBox.SUP;
		
		/// <summary>
		/// The base is written first. For OVER, the stored [over, base] is written as 1, 0. For
		/// UNDER_OVER, [over, base, under] is written as base, under, over.
		/// </summary>
		public static int[] underOrder = new int[]{0, 1};
		public static int[] overOrder = new int[]{1, 0};
		public static int[] underOverOrder = new int[]{1, 2, 0};
		
		/**
		* Always aligned in the center
		*/
		public static int[] center = new int[]{Styles.CENTER};
		
		public UnderOverBox() : base()
		{}
		
		public override void  onCalc(GraphicsContext gc) 
        {
			int cn = type == UNDER ? 0:1;
			
			BoxUtils.onVerticalAlignHelper(gc, this, UnderOverBox.center, cn, 0);
			
			AbstractBox center = this.getChild(cn);
			
			int upH = 0;
			int downH = 0;
			
			if(this.type == OVER || this.type == UNDER_OVER)
            {
				AbstractBox upBox = this.getChild(0);
				
				// upH is capped at the over-script's height, and the rest of diff moves the
				// over-script down. Example: diff 6 and height 4 raise the base by 4 and lower the
				// over-script by 2.
				int diff = center.getBoxOffset(gc, 7);
				upH = WInteger.min(diff, upBox.height);
				center.y -= upH;
				this.height -= upH;
				this.baseline -= upH;
				
				if(upH < diff) {
					upBox.y += diff - upH;
				}
			}
			
			if(this.type == UNDER || this.type == UNDER_OVER)
            {
				AbstractBox downBox = this.getChild(this.type == UNDER ? 1:2);

				downH = center.getBoxOffset(gc, 5);
				// The under-script first undoes the upH shift, then moves by offset 5. The height
				// shrinks by min(-downH, its height).
				downBox.y += -upH + downH;
				this.height -= WInteger.min(-downH, downBox.height);
			}
		}
		
		public override void  onSerialize(Serializer s) 
        {
			s.beginTagQFirst();
			this.type = s.beginTagQ(this, "munder", this.type, UNDER);
			this.type = s.beginTagQ(this, "mover", this.type, OVER);
			this.type = s.beginTagQ(this, "munderover", this.type, UNDER_OVER);
			s.beginTagQLast(this);
			int[] order;
			
			if(type == UNDER) order = underOrder;
			else if(type == OVER) order = overOrder;
			else order = underOverOrder;
			s.serializeChildrenOrder(this, order);
			s.endTagQ();
		}
		
		public override void  trimChildren() 
        {
			BoxUtils.ensureTokensBox(this);
		}
		
		public override AbstractBox cloneBox()
		{
			UnderOverBox ssb = new UnderOverBox();
			ssb.type = this.type;
			onCloneBox(ssb);
			return ssb;
		}
		
		public override int getStretchyWidth(int pos) 
        {
			// Stretchy children span the full width of this box.
			return width;
		}

		public override void invalidateCalc() {
			base.invalidateCalc();
			
			// Every child that is still valid is invalidated as well.
			for (int i = 0; i < getCount(); i++)
            {
				AbstractBox child = getChild(i);
				if (child.isCalcValid) child.invalidateCalc();
			}
		}
	}
}
