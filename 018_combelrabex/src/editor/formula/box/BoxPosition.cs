/*
 * Represents a caret slot as a local index x inside a selectable box, and walks the box tree to
 * find the neighbouring slot in either direction. next and previous call findNext. findNext weighs
 * the slot one step along in the same box against any child lying in between. findInside descends
 * to the first or last slot of a subtree. findOutside climbs to parents when a box has no more
 * slots in that direction. getPosition turns the local slot into a global index by adding the
 * slots above the box and the slots of the children before x.
 */
using com.belrabex.std;


namespace com.belrabex.editor.formula.box
{
    public class BoxPosition
    {
        public SelectableBox b;
        public int x;
        
        private BoxPosition()
        {}

        public static BoxPosition newBoxPosition0(SelectableBox b, int x)
        {          
            // x must lie in [0, getLocalPositions()), otherwise an Error is thrown; for example, a
            // box with 3 local positions accepts 0, 1 and 2.
            if(x < 0 || x >= b.getLocalPositions())
            {
               throw new Error("Invalid position");
            }
            
            BoxPosition bp = new BoxPosition();
            bp.b = b;
            bp.x = x;
            
            return bp;
        }
        
        public int getPosition()
        {
            int p = 0;
            // Adds the full slot count of the first x children, capped at the child count, because
            // those children come before slot x in the global numbering.
            for(int i = 0; i < x && i < b.getCount(); i++)
            {
                p += BoxUtils.getAllPositions(b.getChild(i));
            }
            
            return x + BoxUtils.getPositionToTop(b) + p;
        }
        
        public AbstractSelection getSelection()
        {
            return b.getSelection(x, x, null, null);
        }
        
        public BoxPosition next()
        {
            return findNext(b, x, 1);
        }
        
        public BoxPosition previous()
        {
            return findNext(b, x, -1);
        }
        
        private static BoxPosition findOutside(AbstractBox b, int inc)
        {
            AbstractBox parent = b.getParent();
            if(parent==null) return null;
            
            SelectableBox sb = parent.getSelectableBox();
            if(sb==null)
            {
                // With no selectable parent, the walk steps to the sibling at childPos+inc and
                // enters it from the near side; if there is no such sibling, it keeps climbing.
                if(0 <= b.childPos + inc && b.childPos + inc < parent.getCount())
                    return findInside(parent.getChild(b.childPos + inc), inc);
                else
                    return findOutside(parent, inc);
            }
            else
            {
                return findAfterChild(sb, b.childPos, inc);
            }
        }
        
        private static BoxPosition findAfterChild(SelectableBox b, int childPos, int inc)
        {
            // Asks the selectable parent for its slot beside the child on the side of travel; a
            // negative answer means there is none, so the walk climbs further.
            int x = b.getLocalPositionFromChild(childPos, -inc);
            if(x >= 0)
            {
                return BoxPosition.newBoxPosition0(b, x);
            }
            else
            {
                return findOutside(b, inc);
            }
        }
        
        private static BoxPosition findNext(SelectableBox b, int x, int inc)
        {
            BoxPosition nbp = null;
            
            if(0 <= x + inc && x + inc < b.getLocalPositions())
            {
                nbp = BoxPosition.newBoxPosition0(b, x + inc);
            }
            else
            {
                nbp= null;
            }
            
            // nx is the child crossed when moving from x by inc, or -1; if the next local slot
            // borders that same child, the local slot wins, otherwise the caret enters the child.
            int nx = b.getChildFromLocalPosition(x, inc);
            if(nx != - 1)
            {
                int child = (nbp != null) ? nbp.b.getChildFromLocalPosition(nbp.x, inc) : -1;
                if(nx == child && nbp != null) return nbp;
                return findInside(b.getChild(nx), inc);
            }
            else if(nbp!=null) return nbp;
            else return findOutside(b, inc);
            
        }
        
        public static BoxPosition findInside(AbstractBox b, int inc)
        {
            SelectableBox sb = b.getSelectableBox();
            if(sb != null)
            {
                int n = sb.getLocalPositions();
                if(n>0)
                {
                    // Moving forward enters a box at its first slot, moving backward at its last;
                    // a box with no slots is searched through its children or left.
                    if(inc > 0) return BoxPosition.newBoxPosition0(sb, 0);
                    else return BoxPosition.newBoxPosition0(sb, n-1);
                }
            }
            
            int l = b.getCount();
            if (l > 0)
            {
                if(inc > 0) return findInside(b.getChild(0), inc);
                else return findInside(b.getChild(l - 1), inc);
            }
            else return findOutside(b, inc);
        }
        
    }
}
