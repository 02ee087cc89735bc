/*
 * Holds the toolbar state (normal tabs, context tabs, links and listeners) and relays changes to
 * every registered listener. Components call back through fireComponent and updateComponent, which
 * forward to componentFired and componentUpdated. The action-wide setters find all components
 * whose action id matches, using an index built lazily from the normal tabs, and apply setEnabled,
 * setValue or setToggled to each one. Tab indices count the normal tabs first and the context tabs
 * after them.
 */
using System;
using com.belrabex.std;

namespace com.belrabex.editor.toolbar
{
	public class ToolbarModel : ToolbarModelInterface
	{
		/// <summary>
		/// Null until the first action lookup and never rebuilt afterwards, so tabs or components
		/// added later are not indexed.
		/// </summary>
		private Hash<Array<Component>> components;
		private Array<Tab> contextTabs;
		private Array<Hash<Object>> links;
		private Array<ToolbarListener> listeners;
		private Array<Tab> tabs;

		/// <summary>
		/// -1 means no tab is selected. Indices at or above the number of normal tabs refer to
		/// context tabs.
		/// </summary>
		public int selectedTabIndex;

		public ToolbarModel()
		{
			this.components = null;
			this.contextTabs = new Array<Tab>();
			this.links = new Array<Hash<Object>>();
			this.listeners = new Array<ToolbarListener>();
			this.tabs = new Array<Tab>();
			this.selectedTabIndex = -1;
		}

		public void addContextTab(Tab tab)
		{
			this.contextTabs.push(tab);
			Iterator<ToolbarListener> it = this.listeners.iterator();
			while (it.hasNext())
			{
				it.next().contextTabAdded(this, tab);
			}
			// The first context tab is selected only when there are no normal tabs, so index 0 is
			// that context tab. Listeners hear contextTabAdded before tabChanged.
			if (this.tabs.Length == 0 && this.contextTabs.Length == 1)
			{
				this.selectTab(0);
			}
		}

		public void addLink(Hash<Object> link)
		{
			this.links.push(link);
		}

		public void addToolbarListener(ToolbarListener listener)
		{
			this.listeners.push(listener);
		}

		public void addTab(Tab tab)
		{
			this.tabs.push(tab);
			// Adding the first normal tab selects index 0; adding later tabs leaves the selection
			// unchanged.
			if (this.tabs.Length == 1)
			{
				this.selectTab(0);
			}
		}

		public void fireComponent(Component component)
		{
			Iterator<ToolbarListener> it = this.listeners.iterator();
			while (it.hasNext())
			{
				it.next().componentFired(this, component);
			}
		}

		private Array<Component> getComponentsByAction(string action)
		{
			if (this.components == null)
			{
				this.components = new Hash<Array<Component>>();
				Iterator<Tab> it = this.tabs.iterator();
				while (it.hasNext())
				{
					Tab tab = it.next();
					Panel panel = tab.panel;
					int numberOfSections = panel.getNumberOfSections();
					for (int i = 0; i < numberOfSections; i++)
					{
						Section section = panel.getSection(i);
						this.parseComponentsBySection(section, false);
						this.parseComponentsBySection(section, true);
					}
				}
			}
			// An unknown action id yields an empty array, so the action setters do nothing for it.
			Array<Component> output = this.components.get(action);
			if (output == null)
			{
				return new Array<Component>();
			}
			return output;
		}

		public Array<Tab> getContextTabs()
		{
			return this.contextTabs;
		}

		public Array<Hash<Object>> getLinks()
		{
			return this.links;
		}

		public Array<Tab> getTabs()
		{
			return this.tabs;
		}

		private void parseComponentsBySection(Section section, Boolean extra)
		{
			int numberOfComponents = section.getNumberOfComponents(extra);
			for (int component = 0; component < numberOfComponents; component++)
			{
				Component comp = section.getComponent(component, extra);
				// Components whose action has a null id stay out of the index. One id can map to
				// several components, across tabs and across the main and extra lists.
				if (comp.action.id != null)
				{
					Array<Component> c = this.components.get(comp.action.id);
					if (c == null)
					{
						c = new Array<Component>();
						this.components.set(comp.action.id, c);
					}
					c.push(comp);
				}
			}
		}

		public void removeContextTabs()
		{
			Array<Tab> tabs = this.getTabs();
			int numberOfNormalTabs = tabs.Length;
			// If a context tab is selected, selection first moves to the last normal tab; with no
			// normal tabs, that index is -1.
			if (this.selectedTabIndex >= numberOfNormalTabs)
			{
				this.selectTab(numberOfNormalTabs - 1);
			}
			// Context tabs are removed from the end, and each removal is reported with its
			// combined index. For example, 2 normal and 3 context tabs give tabRemoved for 4, 3
			// and 2.
			int index = numberOfNormalTabs + this.contextTabs.Length - 1;
			while (index >= numberOfNormalTabs)
			{
				this.contextTabs.pop();
				Iterator<ToolbarListener> it = this.listeners.iterator();
				while (it.hasNext())
				{
					it.next().tabRemoved(this, index);
				}
				index--;
			}
		}

		public void selectTab(int index)
		{
			// Any index is accepted, and listeners get the old and new index even when they are
			// equal.
			int previousIndex = this.selectedTabIndex;
			this.selectedTabIndex = index;
			Iterator<ToolbarListener> it = this.listeners.iterator();
			while (it.hasNext())
			{
				it.next().tabChanged(this, previousIndex, this.selectedTabIndex);
			}
		}

		public void setActionEnabled(string action, Boolean enabled)
		{
			Iterator<Component> it = this.getComponentsByAction(action).iterator();
			while (it.hasNext())
			{
				it.next().setEnabled(enabled);
			}
		}

		public void setActionValue(string action, string value)
		{
			Iterator<Component> it = this.getComponentsByAction(action).iterator();
			while (it.hasNext())
			{
				it.next().setValue(value);
			}
		}

		public void setActionToggled(string action, Boolean toggled)
		{
			Iterator<Component> it = this.getComponentsByAction(action).iterator();
			while (it.hasNext())
			{
				// Every component bound to this action must be a Button; any other type makes the
				// cast throw InvalidCastException.
				Component component = it.next();
				((Button)component).setToggled(toggled);
			}
		}

		public void updateComponent(Component component)
		{
			Iterator<ToolbarListener> it = this.listeners.iterator();
			while (it.hasNext())
			{
				it.next().componentUpdated(this, component);
			}
		}
	}

}
