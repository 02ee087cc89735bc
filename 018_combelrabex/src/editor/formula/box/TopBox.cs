/*
 * Root box of the tree. It copies its size and baseline from child 0, ensures a TokensBox child
 * through trimChildren, and serializes as a math element with the MathML namespace around its
 * children.
 */
using System;
using com.belrabex.editor.formula;
using com.belrabex.editor.formula.box;

namespace com.belrabex.editor.formula.box
{
	public class TopBox : AbstractBox
	{
		public override void  onCalc(GraphicsContext gc) 
        {
			width = getChild(0).width;
			height = getChild(0).height;
			baseline = getChild(0).baseline;
		}
		
		public override void  trimChildren() 
        {
			BoxUtils.ensureTokensBox(this);
		}
		
		public override void  onSerialize(Serializer s) 
        {
			s.beginTag(this, "math");
			s.exchangeString("xmlns", "http://www.w3.org/1998/Math/MathML", "");
			s.serializeChildren(this);
			s.endTag("math");
		}
		
		public override AbstractBox cloneBox()
		{
			TopBox tb = new TopBox();
			onCloneBox(tb);
			return tb;
		}
	}
	
}
