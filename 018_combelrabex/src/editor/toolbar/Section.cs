/*
 * Groups toolbar components into a main list and an extra list. The extra flag on each add, get
 * and count call picks the list. Each list keeps insertion order and is indexed from zero. layout
 * and extraLayout are stored as given for the two lists, alongside the constants VERTICAL_LAYOUT
 * (0) and HORIZONTAL_LAYOUT (1). rows is also stored as given.
 */
using System;
using com.belrabex.std;

namespace com.belrabex.editor.toolbar
{
	public class Section
	{
		public const int VERTICAL_LAYOUT = 0;
		public const int HORIZONTAL_LAYOUT = 1;

		private Array<Component> extraComponents;
		public int extraLayout;
		private Array<Component> mainComponents;
		public int layout;
		public int rows;

		public Section(int layout, int extraLayout, int rows)
		{
			this.extraComponents = new Array<Component>();
			this.extraLayout = extraLayout;
			this.layout = layout;
			this.mainComponents = new Array<Component>();
			this.rows = rows;
		}

		public void addComponent(Component component, Boolean extra)
		{
			if (extra)
			{
				this.extraComponents.push(component);
			}
			else
			{
				this.mainComponents.push(component);
			}
		}

		public Component getComponent(int componentIndex, Boolean extra)
		{
			if (extra)
			{
				return this.extraComponents[componentIndex];
			}
			return this.mainComponents[componentIndex];
		}

		public int getNumberOfComponents(Boolean extra)
		{
			if (extra)
			{
				return this.extraComponents.Length;
			}
			return this.mainComponents.Length;
		}
	}

}
