/*
 * Toolbar component showing one of several icons, where selectedIcon indexes icons. While enabled,
 * select stores the given index and reports it through updateComponent; while disabled, the call
 * is ignored.
 */
using com.belrabex.std;

namespace com.belrabex.editor.toolbar
{
	public class ComboButton : Component
	{
		public Array<Image> icons;
		public int selectedIcon;
		public string tooltip;

		public ComboButton(ToolbarModel parentToolbar, string tooltip, Array<Image> icons, int selectedIcon) : base(parentToolbar, null)
		{
			this.icons = icons;
			this.selectedIcon = selectedIcon;
			this.tooltip = tooltip;
		}

		public override ComboButton getComboButton()
		{
			return this;
		}

		public void select(int index)
		{
			if (this.enabled)
			{
				this.selectedIcon = index;
				this.parentToolbar.updateComponent(this);
			}
		}
	}
}
