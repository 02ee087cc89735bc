/*
 * Gathers static helpers for formula boxes: baseline and vertical-stack layout, conversion between
 * global caret indices and BoxPosition objects, point-to-caret mapping and up/down caret moves,
 * joining two caret selections at their nearest common selectable ancestor, and serializer-driven
 * initialisation, attribute copy and tag lookup. Global indices count slots depth-first. They use
 * each box's cached allPositions plus the local slots a SelectableBox places before each child, so
 * findBoxPosition and getPositionToTop walk the same numbering from opposite ends.
 */
using System;
using com.belrabex.common;
using com.belrabex.editor.formula;
using com.belrabex.std;


namespace com.belrabex.editor.formula.box
{
    public class BoxUtils
    {
        /// <summary>
        /// bs[i] is child i's baseline offset from the shared baseline (negative means above); the
        /// baseline becomes the largest child.baseline-bs[i]. For example, children with baselines
        /// 10 and 8 and offsets -5 and 0 give baseline 15, and y values 0 and 7.
        /// </summary>
        public static void onCalcHelper(GraphicsContext gc, AbstractBox b, ArrayInt bs) {

            int maxunderBaseline = 0;
            // Baseline restarts at 0 so it acts as the floor for the max; only the first bs.Length
            // children are placed, and x is left untouched.
            b.baseline = 0;
            for (int i = 0; i < bs.Length; i++) {
                b.baseline = IntegerTools.max(b.getChild(i).baseline - bs[i], b.baseline);

                maxunderBaseline = IntegerTools.max(
                        bs[i] + b.getChild(i).underBaseline(), maxunderBaseline);
            }
            
            b.height = b.baseline + maxunderBaseline;

            for (int i = 0; i < bs.Length; i++) {
               b.getChild(i).y = b.baseline - (b.getChild(i).baseline - bs[i]);
                
            }
            
        }


        /// <summary>
        /// Stacks children top to bottom at x 0, then aligns each one by align[i]: null or empty
        /// means left, and when there are fewer entries than children the last entry repeats.
        /// </summary>
        public static void onVerticalAlignHelper(GraphicsContext gc, AbstractBox b, int[] align,
                int pbaseline, int margin) {

            b.height = 0;
            b.width = 0;

            for (int i = 0; i < b.getCount(); i++) {
                AbstractBox children = b.getChild(i);
                children.x = 0;
                children.y = b.height;
                // The margin follows every child including the last, so height is the sum of the
                // heights plus count times the margin.
                b.height += children.height + margin;
                b.width = IntegerTools.max(b.width, children.width);
            }

            int a;
            for (int i = 0; i < b.getCount(); i++) {
                AbstractBox child = b.getChild(i);
                if (align == null || align.Length == 0) {
                    a = Styles.LEFT;
                } else if (i < align.Length) {
                    a = align[i];
                } else {
                    a = align[align.Length - 1];
                }

                if (!(a == Styles.LEFT)) {
                    if (a == Styles.RIGHT) {
                        child.x = b.width - child.width;
                    }
                    if (a == Styles.CENTER) {
                        // Integer division, so an odd leftover pixel goes to the right side.
                        child.x = (b.width - child.width) / 2;
                    }
                }
            }

            int pb = pbaseline;
            // A non-negative pbaseline takes that child's baseline; otherwise a single child gives
            // its own baseline, and several children put it at half height plus the axis offset.
            if (pb >= 0) {
                b.baseline = b.getChild(pb).y + b.getChild(pb).baseline;
            } else {
                if (b.getCount() == 1)
                    b.baseline = b.getChild(0).y + b.getChild(0).baseline;
                else
                    b.baseline = b.height / 2 + gc.getMiddle();

            }

        }

        public static void addTopMarginToChild(AbstractBox b, int i, int m) {
            // Adds only the shortfall needed for child i to extend m above the box's baseline,
            // never a negative amount; for example, child baseline 12, m 4 and box baseline 14
            // give 2.
            int m2 = IntegerTools.max(b.getChild(i).baseline + m - b.baseline, 0);
            addTopMargin(b, m2);
        }
        /// <summary>
        /// Pushes every child down and grows baseline and height by the same amount, so the space
        /// below the baseline stays unchanged.
        /// </summary>
        public static void addTopMargin(AbstractBox b, int extra) {
            for (int i = 0; i < b.getCount(); i++) {
                b.getChild(i).y += extra;
            }
            b.baseline += extra;
            b.height += extra;
        }

        public static int maxWidthChildren(AbstractBox b) {
            // With no children the large negative starting value is returned as is.
            int max = -1073741824;
            for (int i = 0; i < b.getCount(); i++) {
                 max = IntegerTools.max(b.getChild(i).width, max);
            }
            return max;
        }

        public static void horizontalCenter(AbstractBox b, int margin) {

            int max = maxWidthChildren(b);
            for (int i = 0; i < b.getCount(); i++) {
                // Math.Round uses round-half-to-even, so a 5-pixel difference gives 2.5, which
                // rounds to 2, before the margin is added.
                b.getChild(i).x = (int)System.Math.Round((double)(max - b.getChild(i).width) / 2) + margin;
            }
            b.width = max + 2 * margin;
        }
      
        public static void horizontalLeft(AbstractBox b, int margin) {

            int max = maxWidthChildren(b);
            for (int i = 0; i < b.getCount(); i++) {
                // Every child sits at x 0, while width still counts both margins.
                b.getChild(i).x = 0;
            }
            b.width = max + 2 * margin;
        }   
      
        public static int getAllPositions(AbstractBox b) {
            // Validation runs first so the cached allPositions is current.
            b.validatePositions();
            return b.allPositions;
        }

        /// <summary>
        /// Global index of the first slot in b's subtree: earlier siblings' slot totals plus the
        /// parent's local slots before b, repeated up to the root, which contributes 0.
        /// </summary>
        public static int getPositionToTop(AbstractBox b)
        {
            AbstractBox parent = b.getParent();
            if(parent == null) return 0;
            int p;
            
            int ap = 0;
            for(p=0; p < b.childPos; p++)
            {
                ap+=getAllPositions(parent.getChild(p));
            }
            
            SelectableBox sb = parent.getSelectableBox();
            if(sb!=null) ap+=sb.getLocalPositionsBefore(b.childPos);
            return ap + getPositionToTop(parent);
        }
        
        /// <summary>
        /// Climbs until p is reached, keeping b as p's direct child, then returns p's local slot
        /// just before that child (left) or just after it; returns -1 if p is not an ancestor.
        /// </summary>
        private static int getPosition(SelectableBox p, AbstractBox b, bool left)
        {
             for(AbstractBox i = b.getParent(); i != null; i= i.getParent())
             {
                 if(i == p) return p.getLocalPositionsBefore(b.childPos+((left)?0:1))-1;
                 b = i;
             }
             return -1;
        }


        public static Point getBoxPoint(AbstractBox p, AbstractBox c)
        {
            int x = 0, y = 0;
            
            // Sums offsets from c up to p but not including p, so p must be c or one of its
            // ancestors.
            for(; c != p; c = c.getParent())
            {
                x+=c.x;
                y+=c.y;
            }
            
            return Point.newPoint0(x, y);
        }
        
        
        
        public static AbstractSelection select(AbstractBox b, int begin, int length)
        {
            // A zero length gives a caret; otherwise carets at both ends are joined.
            if (length == 0)
            {
                BoxPosition bp = findBoxPosition(b, begin);
                return bp.getSelection();
            }
            else
            {
                AbstractSelection start = select(b, begin, 0);
                AbstractSelection end = select(b, begin + length, 0);
            
                return joinSelections(start, end);
            }
        }
        
        public static AbstractSelection joinSelections(AbstractSelection as0, AbstractSelection as1)
        {
            AbstractBox b = commonAncestor(as0.getBox(), as1.getBox());
            
            // Climbs from the common ancestor to the nearest SelectableBox; without one, no joined
            // selection exists.
            for(; b != null && !(b is SelectableBox); b = b.getParent())
                ;
            
            if(b == null) return null;
            
            SelectableBox sb = (SelectableBox)b;
            
            int b0, b1;
            AbstractSelection l = null; 
            AbstractSelection r = null;
            
            
            if(as0.getBox()==b) 
            {
                b0 = as0.x0;
            }
            else if(as0.getBox().getParent()==b && as0.fillToRight())
            {
                b0 = getPosition(sb, as0.getBox(), false);
                l = as0;
            }
            else
            {
                b0 = getPosition(sb, as0.getBox(), true);
            }
            
            
            if(as1.getBox()==b)
            {
                b1 = as1.x0;
            }
            else if(as1.getBox().getParent()==b && as1.fillToLeft())
            {
                b1 = getPosition(sb, as1.getBox(), true);
                r = as1;
            }
            else
            {
                b1 = getPosition(sb, as1.getBox(), false);
            }
         
            return sb.getSelection(b0, b1, l, r);
        }
        
        public static void ensureTokensBox(AbstractBox b)
        {
            int i;
            int n = b.getCount();
            
            for(i = 0; i < n; i++)
            {
                AbstractBox c = b.getChild(i);
                if(!(c is TokensBox))
                {
                    
                    // Replaces the non-TokensBox child with a TokensBox wrapping it at the same
                    // index, so the child count n stays valid.
                    Array<AbstractBox> cs = b.delete(i, 1);
                    TokensBox tb = new TokensBox();
                    tb.insertBox(0, cs[0]);
                    b.insertBox(i, tb);
                }
            }
        }
        
        /// <summary>
        /// e counts global slots taken by earlier children's subtrees, and c counts this box's
        /// local slots before child l. For example, with 1 local slot before a 3-slot child, x=0 is
        /// local slot 0 and x=2 is child offset 1.
        /// </summary>
        public static BoxPosition findBoxPosition(AbstractBox b, int x)
        {
            int n, p, e, l, c;
            c = 0;
            SelectableBox myBox=null;
            myBox=b.getSelectableBox();
            n=b.getCount();
            p=0;
            e=0;
            for (l=0; l<n; l++)
            {
                if(myBox!=null)
                    c=myBox.getLocalPositionsBefore(l);
                else
                    c=0;
                if (x<c+e)
                {
                    return myBox.getBoxPosition((x-e));
                }
                p=e+getAllPositions(b.getChild(l));
                if (x<c+p)
                {
                    return findBoxPosition(b.getChild(l), x-c-e);
                }
                e=p;
            }
            // Past the last child, the index falls on a trailing local slot of this box.
            return myBox.getBoxPosition(x-e);
        }

        /// <summary>
        /// Prints the full type name, a TextBox's text in brackets, and any children
        /// comma-separated in parentheses.
        /// </summary>
        public static String treeToString(AbstractBox a) 
        {
            String s = a.GetType().FullName;
            if (a is TextBox) return s+"["+((TextBox)a).getText()+"]";

		    int i;
		    int n = a.getCount();
		   		    
		    if(n > 0) s+="(";
		    
		    for(i = 0; i < n; i++)
		    {
			    if(i > 0) s+=",";
			    s+=treeToString(a.getChild(i));
			}
		    if(n > 0) s+=")";
            return s;  
        }
        
        
        /*
        Nos da el ultimo ancestro (ya que estamos recorriendo el bosque al reves)
        que es común a las dos cajas
        */
        public static AbstractBox commonAncestor(AbstractBox a1, AbstractBox a2) 
        {
            
            // Both lists run from the box up to the root, so comparing from their ends starts at
            // the roots; different roots give null.
            Array<AbstractBox> l0 = getParentList(a1);
            Array<AbstractBox> l1 = getParentList(a2);
            AbstractBox result;
          
            int i0 = (l0.Length) - 1;
            int i1 = (l1.Length) - 1;
            
            result = null;
            while(i0 >= 0 && i1 >= 0)
            {
                if(l0[i0] != l1[i1]) return result;
                result = l0[i0];
                i0--;
                i1--;
            }
            return result;
        }

        public static Array<AbstractBox> getParentList(AbstractBox a)
        {
    
		    // The box itself comes first and the root last.
		    Array<AbstractBox> l = new Array<AbstractBox>();
		    AbstractBox c = a;
		    do
		    {
			    l.push(c);
			    c = c.getParent();
		    }while (c != null); //mientras haya un ancestro
		    return l;
        }
        
        public static String selectionTreeToString(AbstractSelection a) 
        {
            String s = a.GetType().FullName;
		    s+=" b=" + a.getBeginPosition() + ",e=" + a.getEndPosition();
		    s+=" x0=" + a.x0 + ",x1=" + a.x1;
		    if(a.left != null) s+= " L.$("+selectionTreeToString(a.left) + ")";
		    if(a.right != null) s += " R.$(" + selectionTreeToString(a.right)+ ")";
		    return s;
        }

        public static bool isEditable(BoxPosition bp, bool selection) 
        {
            return bp.b.isEditableLocalPosition(bp.x, selection);
		}

        public static Rectangle getRectangleFromPosition(AbstractBox top, BoxPosition bp) 
        {

            // Uses the first rectangle of the zero-width selection at the slot, moved into top's
            // coordinates.
            Array<Rectangle> rects = bp.b.getSelectionRectangles(bp.x, bp.x);
		    Point p = getBoxPoint(top, bp.b);
		    Rectangle r = rects[0];
		    r.x += p.x;
		    r.y += p.y;
		    return r;
		}

        public static Point getPointFromPosition(AbstractBox top, BoxPosition bp) 
        {

            Array<Rectangle> rects = bp.b.getSelectionRectangles(bp.x, bp.x);
		    Point p = getBoxPoint(top, bp.b);

		    Rectangle r = rects[0];

		    // x comes from the caret rectangle; y is the slot box's baseline, not the rectangle's
		    // top.
		    return Point.newPoint0(r.x + p.x, (p.y + bp.b.baseline));
		}

        public static int yDistance(int y, Rectangle r) 
        {
		    // 0 when y lies within the rectangle's vertical span, else the gap to the nearer edge.
		    if(y < r.y) return r.y - y;
		    else if(y > r.y + r.height) return y - (r.y + r.height);
		    else return 0;
		}

        /// <summary>
        /// Scores every editable global index by squared distance to its caret, flattened to a
        /// 1-pixel strip at mid-height; ties prefer the taller caret, then the earlier index.
        /// Returns -1 if nothing is editable.
        /// </summary>
        public static int getPositionFromPoint(AbstractBox a, bool selection, Point p)
        {
            int n, d = -1, ch;
            int i;
            int dint, hint, hmax;
            Rectangle dmin = null;

            n = getAllPositions(a);
            hint = 0;
            hmax = 0;

            BoxPosition ibp = findBoxPosition(a, 0);
            for (i = 0; i < n; i++) 
            {
                BoxPosition bp = ibp;
                // The walking BoxPosition is advanced only while another index remains, so it
                // stays in step with i without passing the last slot.
                if (i + 1 < n) 
                {
                    ibp = bp.next();
                }
                if (!isEditable(bp, selection)) continue;
                Rectangle r = getRectangleFromPosition(a, bp);
                ch = r.height;
                r.y += (int)Math.Floor(r.height/2.0);
                r.height = 1;
                
                dint = distance2(p, r);

                if (d == -1 || dint < hint || (dint == hint && ch > hmax))
                {
                    d = i;
                    dmin = r;
                    hint = dint;
                    hmax = ch;
                }
            }

            return d;
        }
    
        /// <summary>
        /// Squared distance from the point to the rectangle, 0 inside; for example, a point 3 left
        /// of and 4 above the corner gives 25.
        /// </summary>
        private static int distance2(Point p, Rectangle r) 
        {
            int h = 0;
            int v = 0;
            if (p.x < r.x) h += (r.x - p.x) * (r.x - p.x);
            if (p.x > r.x + r.width) h += (r.x + r.width - p.x) * (r.x + r.width - p.x);
            if (p.y < r.y) v += (r.y - p.y) * (r.y - p.y);
            if (p.y > r.y + r.height) v += (r.y + r.height - p.y) * (r.y + r.height - p.y);
            return h + v;
        }
        
    
        /// <summary>
        /// Larger of the horizontal and vertical gaps, 0 inside.
        /// </summary>
        private static int distance1(Point p, Rectangle r) 
        {
            int dx = 0;
            int dy = 0;
            if (r.x > p.x) dx = r.x - p.x;
            if (p.x > r.x + r.width) dx = p.x - (r.x + r.width);
            if (r.y > p.y) dy = r.y - p.y;
            if (p.y > r.y + r.height) dy = p.y - (r.y + r.height);
            return WInteger.max(dx, dy);
        }
      
       
        public static AbstractBox commonAncestorFromPositions(AbstractBox a, int i, int j) 
        {
            BoxPosition cause = findBoxPosition(a, i);
            BoxPosition current = findBoxPosition(a, j);
            return commonAncestor(cause.b, current.b);
        }

        /// <summary>
        /// Picks an editable index strictly above (up) or below caret k. A larger getDepth of its
        /// common ancestor with k wins first, then the row nearest p, then the smallest horizontal
        /// gap; returns -1 when none qualifies.
        /// </summary>
        public static int moveUp(AbstractBox a, int k, bool up, bool selection) 
        {
            int n;
            int i;
            int d = -1;
            int dint;
            int hint;
            Point p;
            Point dmin = null;
            hint = 0;
            n = getAllPositions(a);
            BoxPosition bp = findBoxPosition(a, 0);
            p = getPointFromPosition(a, findBoxPosition(a, k));
            for (i = 0; i < n; i++) 
            {
                BoxPosition position = bp;

                if (i + 1 < n)
                {
                    bp = position.next();
                    BoxPosition s = findBoxPosition(a, i + 1);

                    if (!(bp.b == s.b && bp.x == s.x))
                    {
                        bp = position.next();
                    }
                }
               if (!isEditable(position, selection)) continue;
                
                Point q = getPointFromPosition(a, position);
                
                if (!((up && q.y < p.y) || (!up && q.y > p.y))) continue;
                
                dint = commonAncestorFromPositions(a, k, i).getDepth();

                // The negation accepts the first candidate, a larger depth, or an equal depth that
                // is nearer vertically or on the same row nearer horizontally.
                if(!(d != -1 && !(dint > hint || (dint == hint && ((up && q.y > dmin.y ) || 
                        (!up && q.y < dmin.y ) || 
                        (q.y == dmin.y && Math.Abs(q.x - p.x) < Math.Abs(dmin.x - p.x)))))))
                {
                    dmin = q;
                    d = i;
                    hint = dint;
                }
            }
            return d;
        }
        
        /// <summary>
        /// Serializer modes: DEFAULT_READ_MODE initializes a box, INIT_WRITE_MODE then INIT_READ_MODE copy
        /// attributes from src to dest, GET_TAG_MODE stores the tag and GET_BOX_INFO stores box info.
        /// </summary>
        public static void initBox(AbstractBox b)
        {
            Serializer s = new Serializer();
            s.setMode(Serializer.DEFAULT_READ_MODE);
            s.serializeBox(b);
        }


        public static void copyAttributes(AbstractBox src, AbstractBox dest)
        {
            Serializer s = new Serializer();
            // The same Serializer must capture src in write mode before dest is filled in read
            // mode.
            s.setMode(Serializer.INIT_WRITE_MODE);
            s.serializeBox(src);
            s.setMode(Serializer.INIT_READ_MODE);
            s.serializeBox(dest);
        }

        public static String getTag(AbstractBox ab) {
            Serializer s = new Serializer();
            s.setMode(Serializer.GET_TAG_MODE);
            s.serializeBox(ab);
            return s.getStoreTag();
        }

        /// <summary>
        /// Preorder: each box is invalidated before its children.
        /// </summary>
        public static void invalidateAll(AbstractBox box) {
            box.invalidate();
            for(int i = 0; i < box.getCount(); i++) {
                invalidateAll(box.getChild(i));
            }
        }

        /// <summary>
        /// Lists info from box up to the root; position is the global index of the nearest
        /// selectable box seen so far, so non-selectable ancestors repeat a deeper box's position.
        /// </summary>
        public static Array<BoxInfo> getPathsOfBoxes(AbstractBox box) {
            Array<BoxInfo> array = new Array<BoxInfo>();
            AbstractBox current = box;
            SelectableBox cursor= null;
            while(current != null) {
                Serializer serializer = new Serializer();
                serializer.setMode(Serializer.GET_BOX_INFO);
                serializer.serializeBox(current);
                BoxInfo info = serializer.geStoreBoxInfo();
                if(current is SelectableBox) 
                    cursor=(SelectableBox)current;

                info.position=getPositionToTop(cursor);
                array.push(info);
                current = current.getParent();
            }
            return array;
        }

        private static int EMPTY_BOX_COLOR = 0x6400;

        /// <summary>
        /// Outlines the box from ymargin down to the baseline, inset by xmargin on each side, then
        /// restores the caller's colour.
        /// </summary>
        public static void drawBoxRectangle(GraphicsContext gc, AbstractBox b, int xmargin, int ymargin, int xdespl, int ydespl)
        {
            int color = gc.getColor();
            gc.setColor(EMPTY_BOX_COLOR);
            gc.drawHorizontalLine(0, xmargin, ymargin, b.width - 2*xmargin); //top
            gc.drawHorizontalLine(1, xmargin, b.baseline-1, b.width - 2*xmargin); //bottom
            gc.drawVerticalLine(2, xmargin, ymargin, b.baseline - ymargin);
            gc.drawVerticalLine(3, b.width - xmargin - 1, ymargin, b.baseline - ymargin);
            gc.setColor(color);
        }
        
        public static void copyStyles(AbstractBox src, AbstractBox dest) {
            // dest gets the result of cloneStyle() and is notified so its style-dependent state
            // can react.
            dest.styles = src.styles.cloneStyle();
            dest.notifyStylesChanged();
        }

    }
}
