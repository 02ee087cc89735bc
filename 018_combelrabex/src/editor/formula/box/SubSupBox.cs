/*
 * Places subscripts and superscripts next to the control, which is the sibling just before this
 * box in its parent. onCalc reads the control and sets each script's x from the control's offsets.
 * It pushes one baseline per script, computed by the static helpers, and takes the width from the
 * farthest right edge. onPostCalc runs onCalc again when the preceding sibling has changed. The
 * subscript is child 0 for SUB and SUB_SUP; the superscript is child 1 in SUB_SUP and child 0 in
 * SUP.
 */
using com.belrabex.common;
using com.belrabex.std;
        using com.belrabex.editor.formula;
        using com.belrabex.editor.formula.box;

namespace com.belrabex.editor.formula.box
{
	public class SubSupBox : AbstractBox
	{
		public static int SUB = 0;
		public static int SUB_SUP = 1;
		public static int SUP = 2;
		
		/**
		* One of SUB, SUP or SUB_SUP
		*/
		public int type;
		/// <summary>
		/// Holds the control seen by the last onCalc; onPostCalc compares against it.
		/// </summary>
		private AbstractBox control;
		
		public SubSupBox() : base()
		{}
		
		public override void  onCalc(GraphicsContext gc) 
        {
			control = getControl();
			
			
			ArrayInt baselinesList = new ArrayInt();
			
			if(type == SUB || type == SUB_SUP) {
				// Scripts use the control's offsets 2 (sub) and 0 (sup). With no control they
				// start at x 0.
				getChild(0).x = control != null ? control.getBoxOffset(gc, 2) : 0;
				baselinesList.push(computeSubBaseline(gc, getChild(0), control));
			}
				
			if(type == SUP || type == SUB_SUP) {
				int childPos = type == SUB_SUP ? 1:0;
				getChild(childPos).x = control != null ? control.getBoxOffset(gc, 0) : 0;
				baselinesList.push(computeSupBaseline(gc, getChild(childPos), control));
				
			}
			
			this.width = 0;
			for(int i = 0; i < this.getCount(); i++) {
				// The width reaches the right edge of the widest child, offset included.
				this.width = WInteger.max(this.width, this.getChild(i).width + this.getChild(i).x);
			}
			
			BoxUtils.onCalcHelper(gc, this, baselinesList);
		}
		
		public override bool onPostCalc(GraphicsContext gc) 
        {
			// Returns false when the control is unchanged. Otherwise it restores this box's styles
			// on gc before recalculating.
			if(control == this.getControl()) {
                return false;
            }
            else {
                gc.setStyle(this.actualStyles);
                this.onCalc(gc);
                return true;
            }
		}
		
		public override void  trimChildren() 
        {
			BoxUtils.ensureTokensBox(this);
		}
		
		public AbstractBox getControl() 
        {
			// At position 0 there is no previous sibling, so null is returned.
			if(this.childPos> 0) {
				return this.getParent().getChild(this.childPos - 1);
			}
			return null;
		}
		
		public override AbstractBox cloneBox()
		{
			SubSupBox ssb = new SubSupBox();
			ssb.type = this.type;
			onCloneBox(ssb);
			return ssb;
		}
		
		/**
		* Need to know the height of the base tokensbox or 
		* the height of the operator in the case of TextBoxes.
		*/
		public static int computeSupBaseline(GraphicsContext gc, AbstractBox b, AbstractBox control) 
        {
			int baseline;
			int imb;
			
			int upMax = gc.getLength(0.4);
			if(control != null) {
				baseline = control.baseline;
				imb = control.getBoxOffset(gc, 1);
			}else {
				baseline = gc.getLength(0.75);
				imb = 0;
			}
			// Example: control baseline 20, getLength(0.6) = 12 and imb 0 give addUp -8. A script
			// underBaseline of 5 makes newUp -3. With upMax 8, min(-3, -8) = -8, so the result is
			// -13. This keeps the script's bottom at least upMax above the line.
			int addUp = - (baseline - gc.getLength(0.6)) + imb;
			
			int newUp = addUp + b.underBaseline();
			
			newUp = WInteger.min(newUp, -upMax);
			addUp = newUp - b.underBaseline();
			
			return addUp;
		}
		
		public static int computeSubBaseline(GraphicsContext gc, AbstractBox b, AbstractBox control) 
        {
			int baseline;
			int imb;
			int downMax = gc.getLength(0.5);
			if(control != null) {
				baseline = control.underBaseline();
				imb = control.getBoxOffset(gc, 3);
			}else {
				baseline = gc.getLength(0.25);
				imb = 0;
			}
			
			// Example: control underBaseline 4 and imb 0 give addDown 4. A script baseline of 10
			// makes newDown -6. With downMax 5, max(-5, -6) = -5, so the result is 5.
			int addDown = baseline + imb;
			
			int newDown = addDown - b.baseline;
			newDown = WInteger.max(-downMax, newDown);
			addDown = newDown + b.baseline;
			
			return addDown;
		}
		
		public override void  onSerialize(Serializer s) 
        {
			    s.beginTagQFirst();
				// type is reassigned from each candidate tag's result, in the same order as the
				// type constants are checked.
				this.type = s.beginTagQ(this, "sub", type, SUB);
				this.type = s.beginTagQ(this, "sup", type, SUP);
				this.type = s.beginTagQ(this, "subsup", type, SUB_SUP);
				s.beginTagQLast(this);
				s.serializeChildren(this);
				s.endTagQ();
		}

	}
}
