/*
 * Drop-down toolbar component whose value must be a key of options. checkValue rejects null and
 * unknown keys, so setValue ignores them. select fires the component to listeners even when the
 * option was rejected.
 */
using com.belrabex.std;

namespace com.belrabex.editor.toolbar
{
	public class Select : Component
	{
		public Hash<string> options;
		public string tooltip;

		public Select(ToolbarModel parentToolbar, Action action, string tooltip, Hash<string> options, string selectedOption) : base(parentToolbar, action)
		{
			this.action = action;
			this.options = options;
			this.tooltip = tooltip;
			this.value = null;
			if (this.checkValue(selectedOption))
			{
				this.value = selectedOption;
			}
			// If selectedOption is not a key, the first key from the options iterator becomes the
			// value. With no options, the value stays null.
			if (this.value == null)
			{
				Iterator<string> it = this.options.keys();
				if (it.hasNext())
				{
					this.value = it.next();
				}
			}
		}

		//override
		public override bool checkValue(string value)
		{
			return value != null && this.options.exists(value);
		}

		public override Select getSelect()
		{
			return this;
		}

		public void select(string option)
		{
			this.setValue(option);
			this.parentToolbar.fireComponent(this);
		}
	}
}
