using com.belrabex.editor.formula;
using com.belrabex.javaEditor;
using com.belrabex.std;
using com.belrabex.util.test;

namespace com.belrabex.editor.tester.actions
{	
	/// <summary>
	/// This action tests a style flag.
	/// </summary>
	public class GetFlagAction:Action
	{
		/// <summary>The flag to test.</summary>
		string flag;
		
		/// <summary>The desired value of the flag.</summary>
		string value;

		/// <summary>
		/// The constructor
		/// </summary>
		public GetFlagAction()
		{ 
		}
		
		/// <summary>The name of the flag.</summary>
		public void setFlag(string name)
		{
			this.flag=name;
		}
		
		/// <summary>The value. Could be 'true' or 'false'</summary>
		public void setValue(string v)
		{
			this.value=v;
		}
		
		/// <summary>Do the action. </summary>
		/// <param name="t">The EditorTest that must do the action.</param>
		public void doAction(EditorTest t)
		{
			BoxStyleInterface style = t.currentStyles;
			if (style == null) style = new BoxStyle();
			if (flag.Equals("bold"))
			{
				t.ass.testAssert(style.isFlag(BoxStyle.BOLD_FLAG) == value.Equals("true"), "Bold flag");
			}
			else if (flag.Equals("italic"))
			{
				t.ass.testAssert(style.isFlag(BoxStyle.ITALIC_FLAG) == value.Equals("true"), "Italic flag");
			}
			else if (flag.Equals("autoItalic"))
			{
				t.ass.testAssert(!style.isFlagMask(BoxStyle.ITALIC_FLAG) == value.Equals("true"), "Auto italic flag");
			}
			else
			{
				throw new com.belrabex.std.Error("Unknown flag: " + flag);
			}
		}
		
	}
}
