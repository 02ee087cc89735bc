/*
 * Lays out and paints an mfenced element: one child between opening and closing stretchy brackets,
 * each drawn from the first character of its string. onCalc sizes the brackets to the child's
 * height, optionally evening out extents about the axis, and onPaint draws them at both edges.
 * Serialization defaults the delimiters to round brackets, and trimChildren wraps children in
 * TokensBox.
 */
using com.belrabex.common;
using com.belrabex.std;

namespace com.belrabex.editor.formula.box
{
    public class BracketsBox : AbstractBox
    {
        public string open;
        public string close;
        private bool center;

        public BracketsBox()
        {
           this.center=false; 
        }

        public override void onCalc(GraphicsContext gc)
        {
            height = getChild(0).height;
            baseline = getChild(0).baseline;
            getChild(0).y = 0;
            if (center)
            {
                // a is the extent above the axis and b the rest; height becomes twice the larger.
                // For example, baseline 10, middle 4 and height 14 move the child down 2, giving
                // baseline 12 and height 16.
                int a = baseline - gc.getMiddle();
                int b = height - a;
                int c = WInteger.max(a, b);
                if (b > a)
                {
                    baseline += b - a;
                    getChild(0).y = b - a;
                }
                height = 2 * c;
            }
            // Bracket widths depend on height, so they are measured only after height is final.
            int parenthesiWidth = getParenthesiWidth(gc, open);
            getChild(0).x = parenthesiWidth;
            width = getChild(0).width + parenthesiWidth + getParenthesiWidth(gc, close);
        }

        public override void onPaint(GraphicsContext gc)
        {
            StretchyChar sc = new StretchyChar();

            if (open != null && open.Length > 0) sc.draw(gc, open[0], 0, 0, baseline, 0, height);
            if (close != null && close.Length > 0) sc.draw(gc, close[0], width - getParenthesiWidth(gc, close), 0, baseline, 0, height);
        }
        
        private int getParenthesiWidth(GraphicsContext gc, string s)
        {
            // A null or empty delimiter still reserves gc.getLength(0.2) of width.
            if(s == null || s.Length == 0) return gc.getLength(0.2);
            StretchyChar sc = new StretchyChar();  	 		
            return sc.getWidth(gc, s[0], 0, height);	
        }
        
        public override void onSerialize(Serializer s)
        {
            s.beginTag(this, "mfenced");
            open = s.exchangeString("open", open, "(");
            close = s.exchangeString("close", close, ")");
            s.serializeChildren(this);
            s.endTag("mfenced");
        }

        public override void trimChildren()
        {
            BoxUtils.ensureTokensBox(this);
        }

        public override AbstractBox cloneBox()
        {
            BracketsBox b = new BracketsBox();
            this.onCloneBox(b);
            return b;
        }
    }
}
