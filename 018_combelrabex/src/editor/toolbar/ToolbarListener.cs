using com.belrabex.std;

namespace com.belrabex.editor.toolbar
{
    /// <summary>
    /// Tab indices in these events are positions in the toolbar's tab list.
    /// </summary>
    public interface ToolbarListener {

		/**
		 * This method is invoked when a component in the toolbar has been fired.
		 */
		void componentFired(ToolbarModelInterface source, Component component);

		/**
		 * This method is invoked when a component in the toolbar has been updated.
		 */
		void componentUpdated(ToolbarModelInterface source, Component component);

		/**
		 * This method is invoked when a new context tab is added to the toolbar.
		 */
		void contextTabAdded(ToolbarModelInterface source, Tab tab);

		/**
		 * This method is invoked when the current tab of the toolbar has changed.
		 */
		void tabChanged(ToolbarModelInterface source, int from, int to);

		/**
		 * This method is invoked when a context tab has been removed from the toolbar.
		 */
		void tabRemoved(ToolbarModelInterface source, int index);
	}
}
