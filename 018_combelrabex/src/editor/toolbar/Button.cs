/*
 * Clickable toolbar button with no action of its own. click fires it to the parent toolbar's
 * listeners only while enabled. setToggled changes state only on toggleable buttons and only when
 * the value differs, and reports each change through updateComponent.
 */
using System;

namespace com.belrabex.editor.toolbar
{
	public class Button : Component
	{
		public Image icon;
		public Boolean toggleable;
		public Boolean toggled;
		public string tooltip;

		public Button(ToolbarModel parentToolbar, string tooltip, Image icon) : base(parentToolbar, null)
		{
			this.icon = icon;
			this.toggleable = false;
			this.toggled = false;
			this.tooltip = tooltip;
		}

		public void click()
		{
			if (this.enabled)
			{
				this.parentToolbar.fireComponent(this);
			}
		}

		public override Button getButton()
		{
			return this;
		}

		public void setToggled(Boolean toggled)
		{
			if (this.toggleable && this.toggled != toggled)
			{
				this.toggled = toggled;
				this.parentToolbar.updateComponent(this);
			}
		}
	}

}
