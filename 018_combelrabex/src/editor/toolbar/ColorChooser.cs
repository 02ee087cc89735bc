/*
 * Toolbar component whose value is a colour string. checkValue accepts any string, so chooseColor
 * always stores the colour and reports the update before firing the component to listeners.
 */
namespace com.belrabex.editor.toolbar
{
	public class ColorChooser : Component
	{
		public string tooltip;

		public ColorChooser(ToolbarModel parentToolbar, Action action, string tooltip, string chosenColor) : base(parentToolbar, action)
		{
			this.value = chosenColor;
			this.tooltip = tooltip;
		}

		public override bool checkValue(string value)
		{
			return true;
		}

		public void chooseColor(string color)
		{
			this.setValue(color);
			this.parentToolbar.fireComponent(this);
		}

		public override ColorChooser getColorChooser()
		{
			return this;
		}
	}
}
