/*
 * Base for toolbar controls, holding the action, the enabled flag, the owning toolbar and a string
 * value. getButton, getColorChooser, getComboButton and getSelect return null here and this in the
 * matching subclass, which lets callers test the type without a cast. setEnabled notifies the
 * toolbar only on a real change, and setValue only when checkValue accepts the value.
 */
using System;
using com.belrabex.std;

namespace com.belrabex.editor.toolbar
{
	public class Component
	{
		public Action action;
		public Boolean enabled;
		public ToolbarModel parentToolbar;
		public String value;

		public Component(ToolbarModel parentToolbar, Action action)
		{
			this.action = action;
			this.enabled = true;
			this.parentToolbar = parentToolbar;
			this.value = null;
		}

		/// <summary>
		/// Rejects everything here, so setValue on a plain Component never changes value.
		/// Subclasses override this to accept values.
		/// </summary>
		public virtual Boolean checkValue(String value)
		{
			return false;
		}

		public virtual Button getButton()
		{
			return null;
		}

		public virtual ColorChooser getColorChooser()
		{
			return null;
		}

		public virtual ComboButton getComboButton()
		{
			return null;
		}

		public virtual Select getSelect()
		{
			return null;
		}

		public void setEnabled(Boolean enabled)
		{
			if (this.enabled != enabled)
			{
				this.enabled = enabled;
				this.parentToolbar.updateComponent(this);
			}
		}

		public void setValue(String value)
		{
			if (this.checkValue(value))
			{
				this.value = value;
				this.parentToolbar.updateComponent(this);
			}
		}
	}

}
