/*
 * Holds a box's tag name, a caret position number and a list of property arrays.
 */
using System;
using com.belrabex.std;

namespace com.belrabex.editor.formula.box
{
    public class BoxInfo
    {
        public int position;
        public String tagName;
        public Array<Object[]> props;

        public BoxInfo()
        {
            props = new Array<Object[]>();
        }

    }

}
