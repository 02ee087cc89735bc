/*
 * Toolbar tab: a title, icons for the selected and unselected states, and its own Panel, created
 * empty at construction.
 */
namespace com.belrabex.editor.toolbar
{
	public class Tab
	{
		public Panel panel;
		public Image selectedIcon;
		public string title;
		public Image unselectedIcon;

		public Tab(string title, Image selectedIcon, Image unselectedIcon)
		{
			this.panel = new Panel();
			this.selectedIcon = selectedIcon;
			this.title = title;
			this.unselectedIcon = unselectedIcon;
		}
	}

}
