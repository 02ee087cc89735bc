/*
 * Lays out an maction element at the size and baseline of its first child, which is placed at the
 * origin, and exchanges its actiontype attribute with the serializer.
 */
using com.belrabex.std;

namespace com.belrabex.editor.formula.box
{
	public class ActionBox : AbstractBox
	{
		public static string ACTIONTYPE_ARGUMENT = "argument";

		public string actiontype;
		public int selection;

		public ActionBox()
		{
			this.selection = 0;
		}
		
		public override void onCalc(GraphicsContext gc)
		{
			// With no children, height, width and baseline keep whatever values they already had.
			if(getCount()>0)
			{
				AbstractBox child = getChild(0);
				
				this.height = child.height;
				this.width = child.width;
				this.baseline = child.baseline;
				
				child.x = 0;
				child.y = 0;
				
			}
		}

		
		public override void onSerialize(Serializer s)
		{
			s.beginTag(this, "maction");
			// The default is null, so a missing attribute leaves actiontype null.
			this.actiontype = s.exchangeString("actiontype", this.actiontype, null);
			s.serializeChildren(this);
			s.endTag("maction"); 
		}

		public override void onCloneBox(AbstractBox b)
		{
			base.onCloneBox (b);
			
		}

		public override AbstractBox cloneBox()
		{
			ActionBox ab = new ActionBox();
			this.onCloneBox(ab);
			return ab;
		}
	}
}
