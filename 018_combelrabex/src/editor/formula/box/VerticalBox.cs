        /*
         * Subclass of AbstractBox with only a default constructor.
         */
        using com.belrabex.editor.formula;
        using com.belrabex.editor.formula.box;

namespace com.belrabex.editor.formula.box
{
	public class VerticalBox : AbstractBox
	{
		public VerticalBox()
		{}
	}
	
}
