/*
 * Turns toolbar and action definitions into editor model objects. XML input is first converted by
 * xmlToHash into nested hashes holding name and attrs plus either childs or mml. Every parser then
 * walks those hashes, and the cast helpers treat a missing attrs or childs as empty. createToolbar
 * loads a translation table for the requested language and builds an empty ToolbarModel. It hands
 * that model down parseToolbar, parseTab, parseTabContent and parseSection, which create buttons,
 * selects and color choosers and add them to sections. Those widgets look up their behaviour in an
 * action table, normally built beforehand by parseActions, and insertion buttons add their own
 * entries to that same table.
 */
using System;
using com.belrabex.std;
using com.belrabex.editor.toolbar;
using com.belrabex.util.xml;
using com.belrabex.system;

namespace com.belrabex.editor
{
   public class ModelFactory
	{
		
		/// <summary>
		/// A missing value becomes an empty array, so callers can iterate over an absent "childs"
		/// entry without a null check; any non-null value that is not an Array&lt;object&gt; fails
		/// the cast.
		/// </summary>
		private static Array<object> castToArray(object objectInstance)
		{
			if (objectInstance == null)
			{
				return new Array<object>();
			}
			return (Array<object>)objectInstance;
		}
		
		/// <summary>
		/// A missing value becomes an empty hash, so attribute lookups on a node without "attrs"
		/// simply return null.
		/// </summary>
		private static Hash<object> castToHash(object objectInstance)
		{
			if (objectInstance == null)
			{
				return new Hash<object>();
			}
			return (Hash<object>) objectInstance;
		}
		
		/// <summary>
		/// Unlike the other two casts, a missing value stays null, which callers use to detect
		/// optional attributes.
		/// </summary>
		private static string castToString(object objectInstance)
		{
			if (objectInstance == null)
			{
				return null;
			}
			return (string) objectInstance;
		}
		
		/// <summary>
		/// The comparison is made on attributeValue, so an element that lacks the attribute gets
		/// null from the lookup and never matches; for example, searching for id "basic" skips a
		/// panel with no id.
		/// </summary>
		private static Array<object> getElementsByAttributeValue(Iterator<object> i, string attributeName, string attributeValue)
		{
			Array<object> a = new Array<object>();
			while (i.hasNext())
			{
				Hash<object> element = castToHash(i.next());
				Hash<object> attributes = castToHash(element.get("attrs"));
				if (attributeValue.Equals(attributes.get(attributeName)))
				{
					a.push(element);
				}
			}
			return a;
		}
		
		/// <summary>
		/// Matches keep document order, so callers take index 0 as the first matching child.
		/// </summary>
		private static Array<object> getElementsByName(Iterator<object> i, string name)
		{
			Array<object> a = new Array<object>();
			while (i.hasNext())
			{
				Hash<object> element = castToHash(i.next());
				if (name.Equals(element.get("name")))
				{
					a.push(element);
				}
			}
			return a;
		}
		
		/// <summary>
		/// Builds a button in one of two ways: with an "action" attribute it reuses or creates a
		/// named action; otherwise it is an insertion button whose new action carries MathML
		/// content.
		/// </summary>
		private static Button createButton(ToolbarModel toolbar, Hash<object> buttonDefinition, Hash<Action> actionList, ImageFactory imageFactory, Hash<string> translation)
		{
			Hash<object> attributes = castToHash(buttonDefinition.get("attrs"));
			string actionName = castToString(attributes.get("action"));
			Image image = null;
			Action action = null;
			string description = null;
			if (actionName != null)
			{
				// It is an action.
				action = actionList.get(actionName);
				// A name missing from the table still yields a working button, with an Action
				// whose id and command are both that name.
				if (action == null)
				{
					action = new Action(actionName, actionName);
				}
			
				// The label is the action's description, or the action name when that is null, and
				// it is translated either way.
				description = action.description;
				if (description == null)
				{
					description = actionName;
				}
				description = translate(description, translation);
				Array<object> children = castToArray(buttonDefinition.get("childs"));
				Array<object> icons = getElementsByName(children.iterator(), "icon");
				// Icon precedence: an icon child of the button wins, then the action's own icon.
				// Only when both are missing is a synthetic icon definition built with src set to
				// the action name, so the image factory is asked for an image named after the
				// action, such as "undo".
				if( icons.Length == 0)
				{
					if (action.icon == null)
					{
						Hash<object> iconDefinition = new Hash<object>();
						iconDefinition.set("name", "icon");
						Hash<object> iconAttributes = new Hash<object>();
						iconDefinition.set("attrs", iconAttributes);
						iconAttributes.set("src", actionName);
						image = getImage(iconDefinition, imageFactory);
					}
					else 
					{
						image = action.icon;
					}
				}
				else 
				{
					image = getImage(castToHash(icons[0]), imageFactory);
				}
			}
			else
			{
				// It is an insertion.
				string mathml = castToString(attributes.get("content"));
				// done ends up true only when the MathML comes from a content child rather than
				// from the content attribute, and it is stored as action.isMathML.
				bool done = true;
				Array<object> children = castToArray(buttonDefinition.get("childs")); 
				
				if (mathml == null)
				{
					Array<object> mathmlContents = getElementsByName(children.iterator(), "content");
					if (mathmlContents.Length == 0)
					{
						throw new Error("There is not content associated with the button with description \"" + description + "\".");
					}
					mathml = castToString(castToHash(mathmlContents[0]).get("mml"));
				}
				else
				{
					done = false;
				}
				// The insertion action is stored in actionList under its MathML as the key,
				// replacing any earlier entry with the same key.
				action = new Action(mathml, "insertion");
				actionList.set(mathml, action);
				action.content = mathml;
				action.isMathML = done;
				// The description is the translated description attribute; failing that, the
				// translation of the MathML if the table has one; otherwise it stays null.
				description = castToString(attributes.get("description"));
				if (description != null)
				{
					description = translate(description, translation);
				}
				else if (translation.exists(mathml))
				{
					description = translate(mathml, translation);
				}

				string offset = castToString(attributes.get("offset"));
				if (offset != null)
				{
					action.caretOffset = Std.parseInt(offset);
				}
				// Unlike action buttons, an insertion button has no fallback image, so a missing
				// icon child is an error.
				Array<object> icons = getElementsByName(children.iterator(), "icon");
				if( icons.Length == 0)
				{
					throw new Error("There is not icon associated with the button with description \"" + description + "\".");
				}
				image = getImage(castToHash(icons[0]), imageFactory);
			}
			
			Button b = new Button(toolbar, description, image);
			b.action = action;
			
			// Is it toggleable?
			if (action.command.Equals("bold") || action.command.Equals("italic") || action.command.Equals("autoItalic"))
			{
				// The test reads action.command, so an action registered under another id but with
				// command "bold" also gives a toggleable button.
				b.toggleable = true;
			}
			
			return b;
		}
		
		/// <summary>
		/// Requires an action attribute and resolves it like createButton does: an unknown name
		/// gets an Action with id and command equal to the name. The label falls back to the action
		/// name before translation, and the initial colour is "#000000" when no default attribute
		/// is given.
		/// </summary>
		private static ColorChooser createColorChooser(ToolbarModel toolbar, Hash<object> colorChooserDefinition, Hash<Action> actionList, Hash<string> translation)
		{
			Hash<object> attributes = castToHash(colorChooserDefinition.get("attrs"));
			
			string actionName = castToString(attributes.get("action"));
			if (actionName == null)
			{
				throw new Error("There is a color chooser widget without an \"action\" attribute.");
			}
			Action action = actionList.get(actionName);
			if (action == null)
			{
				action = new Action(actionName, actionName);
			}
			string description = castToString(attributes.get("description"));
			if (description == null)
			{
				description = actionName;
			}
			description = translate(description, translation);
			
			string defaultValue = castToString(attributes.get("default"));
			if(defaultValue == null)
			{
				defaultValue = "#000000"; // black
			}

			return new ColorChooser(toolbar, action, description, defaultValue);
		}
		
		/// <summary>
		/// A link is returned as a plain hash with the keys description, url and icon rather than
		/// as a widget. The url and at least one icon child are required, while the description may
		/// remain null.
		/// </summary>
		private static Hash<object> createLink(Hash<object> linkDefinition, ImageFactory imageFactory, Hash<string> translation)
		{
			Image image = null;
			Hash<object> attributes = castToHash(linkDefinition.get("attrs"));
			string description = castToString(attributes.get("description"));
			description = translate(description, translation);
			string url = castToString(attributes.get("url"));
			if (url == null)
			{
				throw new Error("The link with description \"" + description + "\" has not an URL.");
			}
			Array<object> children = castToArray(linkDefinition.get("childs"));
			Array<object> icons = getElementsByName(children.iterator(), "icon");
			if(icons.Length == 0)
			{
				throw new Error("There is not icon associated with the button with description \"" + linkDefinition + "\".");
			}
			image = getImage(castToHash(icons[0]), imageFactory);

			Hash<object> a = new Hash<object>();
			a.set("description", description);
			a.set("url", url);
			a.set("icon", image);
			return a;
		}
		
		private static Select createSelect(ToolbarModel toolbar, Hash<object> selectDefinition, Hash<Action> actionList, Hash<string> translation)
		{
			Hash<object> attributes = castToHash(selectDefinition.get("attrs"));
			
			string actionName = castToString(attributes.get("action"));
			if (actionName == null)
			{
				throw new Error("There is a select widget without an \"action\" attribute.");
			}
			Action action = actionList.get(actionName);
			if (action == null)
			{
				action = new Action(actionName, actionName);
			}
			string description = castToString(attributes.get("description"));
			if (description == null)
			{
				description = actionName;
			}
			description = translate(description, translation);
			// selected is optional and is passed on as null when absent.
			string selected = castToString(attributes.get("selected"));
			
			Hash<string> options = new Hash<string>();
			Iterator<object> i = castToArray(selectDefinition.get("childs")).iterator();
			// A select with no children at all is rejected, and every child must be an option.
			if (!i.hasNext())
			{
				throw new Error("There is a select node with no options.");
			}
			while(i.hasNext())
			{
				Hash<object> children = castToHash(i.next());
				string nodeName = castToString(children.get("name"));
				if (nodeName.Equals("option"))
				{
					Hash<object> optionAttributes = castToHash(children.get("attrs"));
					string id = castToString(optionAttributes.get("id"));
					if (id == null)
					{
						throw new Error("There is an option node without the \"id\" attribute.");
					}
					string label = castToString(optionAttributes.get("label"));
					if (label == null)
					{
						label = id;
					}
					// A repeated option id overwrites the earlier label, and a missing label falls
					// back to the id.
					options.set(id, label);
				}
				else
				{
					throw new Error("Unknown node \"" + nodeName + "\".");
				}
			}

			return new Select(toolbar, action, description, options, selected);
		}
		
		/// <summary>
		/// The language comes from the "language" parameter and defaults to "en"; parameters itself
		/// may be null.
		/// </summary>
		public static ToolbarModel createToolbar(Hash<object> toolbarDefinition, Hash<Action> actionList, ImageFactory imageFactory, Hash<string> parameters)
		{
			string language = "en";
			if (parameters != null && parameters.exists("language"))
			{
				language = parameters.get("language");
			}
			Hash<string> translation = loadTranslation(language);
			
			ToolbarModel toolbar = new ToolbarModel();
			parseToolbar(toolbar, toolbarDefinition, actionList, imageFactory, translation);
			return toolbar;
		}
		
		public static ToolbarModel createToolbarFromXML(Xml xmlToolbarDefinition, Hash<Action> actionList, ImageFactory imageFactory, Hash<string> parameters)
		{
			Hash<object> toolbarDefinition = xmlToHash(xmlToolbarDefinition);
			return createToolbar(toolbarDefinition, actionList, imageFactory,parameters);
		}
		
		/// <summary>
		/// A src attribute takes precedence and loads the image by file name; otherwise the image
		/// is requested from the definition's mml value.
		/// </summary>
		private static Image getImage(Hash<object> iconDefinition, ImageFactory imageFactory)
		{
			string filename = castToString(castToHash(iconDefinition.get("attrs")).get("src"));
			if (filename != null)
			{
				return imageFactory.getImageBySrc(filename);
			}
			string mathml = castToString(iconDefinition.get("mml"));
			return imageFactory.getImageByMathML(mathml);
		}
		
		/// <summary>Loads the translation table of the resource "lang/" + language + ".xml",
		/// but if the language is not found, it will load the English version.</summary>
		/// <param name="language">ISO code.</param>
		/// <returns></returns>
		private static Hash<string> loadTranslation(string language)
		{
			// If even the English resource is missing, this empty table is returned, and translate
			// then hands every key back unchanged.
			Hash<string> translation = new Hash<string>();
			
			ResourceLoader rl = new  ResourceLoader();
			string filename = "lang/" + language + ".xml";
			string content = rl.loadResource(filename);
			
			if (content == null)
			{
				if (language.Equals("en")) 
				{
					// Last chance we failed.
					return translation;
				}
				
				// No translation, we try with English.
				return loadTranslation("en");
			}
				
			// Entries are read from the root element's children: each element named t maps its k
			// attribute to its v attribute, and elements with any other name are ignored.
			Xml xml = WXmlUtils.parseXML(content);
			Iterator<Xml> i = xml.firstChild().elements();
			while(i.hasNext())
			{
				Xml n = i.next();
				if (n.nodeName.Equals("t"))
				{
					translation.set(WXmlUtils.getAttribute(n, "k"), WXmlUtils.getAttribute(n, "v"));
				}
			}

			return translation;
		}
		
		/// <summary>
		/// This function extracts extract the actions. It expects a not null parameter but does not check if it
		/// is really an action list definition.
		/// <param name="actionListDefinition"></param>
		/// </summary>
		/// <returns>An indexed table (by
		/// action identifier) of the action list.</returns>
		public static Hash<Action> parseActions(Hash<object> actionListDefinition, ImageFactory imageFactory)
		{
			// Only children named "action" become entries; other children are skipped silently.
			Hash<Action> actionList = new Hash<Action>();
			Iterator<object> i = castToArray(actionListDefinition.get("childs")).iterator();
			while (i.hasNext())
			{
				Hash<object> actionDefinition = castToHash(i.next());
				if (actionDefinition.get("name").Equals("action")) //action
				{
					Hash<object> actionAttributes = castToHash(actionDefinition.get("attrs"));
					string id = castToString(actionAttributes.get("id"));
					if (id == null)
					{
						throw new Error("There is an action without the \"id\" attribute.");
					}
					// Can be null, because the description is not required.
					string description = castToString(actionAttributes.get("description"));
					
					// Get the content and the icon.
					string mathml = null;
					Image image = null;
					Iterator<object> j = castToArray(actionDefinition.get("childs")).iterator();
					// The scan stops once content is found, so an icon placed after the content
					// element is not read, while an icon placed before it is kept.
					while (j.hasNext() && mathml == null)
					{
						Hash<object> children = castToHash(j.next());
						string nodeName = castToString(children.get("name"));
						if (nodeName.Equals("content"))
						{
							mathml = castToString(children.get("mml"));
						}
						else if (nodeName.Equals("icon"))
						{
							image = getImage(children, imageFactory);
						}
					}
					// use the id as the action otherwise
					string command = castToString(actionAttributes.get("command"));
					// An explicit command wins. Otherwise the command is "insertion" when content
					// was found, or else the id. For example, id "sqrt" with content gives
					// "insertion", and id "undo" with neither gives "undo".
					if (command == null)
					{
						if (mathml != null)
						{
							command = "insertion";
						}
						else
						{
							command = id;
						}
					}
					Action action = new Action(id, command);
					action.description = description;
					action.icon = image;
					// An explicit command "insertion" with no content child fails here, and offset
					// is read only for insertion actions.
					if (command.Equals("insertion"))
					{
						if (mathml == null)
						{
							throw new Error("There is no content associated to the action \"" + actionAttributes.get("id") + "\".");
						}
						action.content = mathml;
						string offset = castToString(actionAttributes.get("offset"));
						if (offset != null)
						{
							action.caretOffset = Std.parseInt(offset);
						}
					}
					
					// A repeated id replaces the earlier action.
					actionList.set(id, action);
				}
			}
			
			return actionList;
		}
		
		/// <summary>Builds the action list from its XML definition.</summary>
		/// <param name="xmlActionListDefinition"></param>
		/// <param name="imageFactory"></param>
		/// <returns></returns>
		public static Hash<Action> parseActionsFromXML(Xml xmlActionListDefinition, ImageFactory imageFactory)
		{
			Hash<object> actionListDefinition = xmlToHash(xmlActionListDefinition);
			return parseActions(actionListDefinition, imageFactory);
		}
		
		/// <summary>
		/// extra is false for a section's own components and true for those inside its nested extra
		/// node. Both kinds are added to the same Section, and the flag is passed through to
		/// addComponent.
		/// </summary>
		private static void parseSection(ToolbarModel toolbar, Section section, Hash<object> sectionDefinition, Hash<Action> actionList, ImageFactory  imageManager, bool extra, bool showDisabled, Hash<string> translation)
		{
			// No attributes for the section.
			Iterator<object> i = castToArray(sectionDefinition.get("childs")).iterator();
			while (i.hasNext())
			{
				Hash<object> component = castToHash(i.next());
				Hash<object> attributes = castToHash(component.get("attrs"));
				//if widget is disabled and showDisabled is false, ignore it. Otherwise, show it.
				if (!showDisabled && "false".Equals(attributes.get("enabled")))
				{
					continue;
				}
				string nodeName = castToString(component.get("name"));
				if (nodeName.Equals("button"))
				{
					Button b = createButton(toolbar, component, actionList, imageManager, translation);
					section.addComponent(b, extra);
				}
				else if (nodeName.Equals("select"))
				{
					Select s = createSelect(toolbar, component, actionList, translation);
					section.addComponent(s, extra);
				}
				else if (nodeName.Equals("colorChooser"))
				{
					ColorChooser cc = createColorChooser(toolbar, component, actionList, translation);
					section.addComponent(cc, extra);
				}
				else if (!extra && nodeName.Equals("extra"))
				{
					// extra is only recognised at the outer level, because the recursion below
					// passes extra = true; an extra nested inside another extra falls through to
					// the unknown node error.
					object layout = attributes.get("layout");
					if (layout != null) // It is optional
					{
						// "horizontal" gives 1 and any other value gives 0; when the attribute is
						// absent, extraLayout is left as it was.
						section.extraLayout = ("horizontal".Equals(layout)) ? 1 : 0;
					}
					parseSection(toolbar, section, component, actionList, imageManager, true, showDisabled, translation);
				}
				else
				{
					throw new Error("Unknown node \"" + nodeName + "\".");
				}
			}
		}
		
		/// <summary>Note: the toolbar and the actionList could have been added themselves.</summary>
		/// <param name="toolbar"></param>
		/// <param name="toolbarDefinition"></param>
		/// <param name="tabDefinition"></param>
		/// <param name="actionList"></param>
		/// <param name="imageFactory"></param>
		private static void parseTab(ToolbarModel toolbar, Hash<object> toolbarDefinition, Hash<object> tabDefinition, Hash<Action> actionList, ImageFactory  imageFactory, bool showDisabled, Hash<string> translation)
		{
			// The tab label comes from description, or from id when description is absent. The
			// icons and the panel are then resolved before the tab is created.
			Hash<object> tabAttributes = castToHash(tabDefinition.get("attrs"));
			Array<object> children = castToArray(tabDefinition.get("childs"));
			
			// Get the name of the tab.
			string description = castToString(tabAttributes.get("description"));
			if (description == null)
			{
				description = castToString(tabAttributes.get("id"));
				if (description == null)
				{
					throw new Error("There is a tab without the \"description\" or \"id\" attributes.");
				}
			}
			description = translate(description, translation);
			
			// Get the icons.
			Array<object> icons = getElementsByName(children.iterator(), "icon");
			if (icons.Length == 0)
			{
				throw new Error("There is not icon associated with the tab \"" + description + "\".");
			}
			Image image = getImage(castToHash(icons[0]), imageFactory);
			// With one icon, that image serves both states; a second icon becomes the selected
			// image, and any further icons are ignored.
			Image selectedImage = image;
			if (icons.Length > 1)
			{
				selectedImage = getImage(castToHash(icons[1]), imageFactory);
			}
			
			// Get the panel it includes.
			string panelName = castToString(tabAttributes.get("panel"));
			if (panelName == null)
			{
				throw new Error("There is not panel associated with the tab \"" + description + "\".");
			}
			// Panels are searched among the toolbar definition's top-level children, not inside
			// the tab, and the first panel whose id matches is used; for example, panel="symbols"
			// picks the first panel element with id "symbols".
			Array<object> panels = castToArray(toolbarDefinition.get("childs"));
			Array<object> allPanels = getElementsByName(panels.iterator(), "panel");
			Array<object> thepanels = getElementsByAttributeValue(allPanels.iterator(), "id", panelName);
			if (thepanels.Length == 0)
			{
				throw new Error("Panel \"" + panelName + "\" does not exist.");
			}
			Hash<object> panel = castToHash(thepanels[0]);
			
			// Create the tab.
			Tab tab = new Tab(description, image, selectedImage);
			// The tab is added before its content is parsed, and tab.panel is then filled in
			// place.
			toolbar.addTab(tab);
			
			// Set the section and print it.
			parseTabContent(toolbar, tab.panel, panel, actionList, imageFactory, showDisabled, translation);
		}
		
		private static void parseTabContent(ToolbarModel toolbar, Panel panel, Hash<object> panelDefinition, Hash<Action> actionList, ImageFactory imageManager, bool showDisabled, Hash<string> translation)
		{
			// Row count per section: the section's rows attribute, else the panel's
			// rowsPerSection, else 2. For example, a panel with rowsPerSection=3 and a section
			// without rows gives 3.
			int rowsPerSection = 2;
			
			Hash<object> panelAttributes = castToHash(panelDefinition.get("attrs"));
			
			string rowsAttribute = castToString(panelAttributes.get("rowsPerSection"));
			if (rowsAttribute != null) //It is optional.
			{
				rowsPerSection = Std.parseInt(rowsAttribute);
			}
			
			Iterator<object> i = castToArray(panelDefinition.get("childs")).iterator();
			while (i.hasNext())
			{
				Hash<object> section = castToHash(i.next());
				string name = castToString(section.get("name"));
				// Children named "disabled" are skipped without error, and any other name besides
				// section throws.
				if (name.Equals("disabled"))
				{
					continue;
				}
				if (!name.Equals("section"))
				{
					throw new Error("Uknown node \"" + name + "\".");
				}

				Hash<object> attributes = castToHash(section.get("attrs"));
				
				//if tab is disabled and showDisabled is false, ignore it. Otherwise, show it.
				if (!showDisabled && "false".Equals(attributes.get("enabled")))
				{
					continue;
				}
				
				// "horizontal" maps to 1 and anything else to 0, and the same value is passed for
				// both layout arguments of Section.
				int layout = ("horizontal".Equals(attributes.get("layout"))) ? 1 : 0;
				
				int rows = rowsPerSection;
				string rowsAttribute2 = castToString(attributes.get("rows"));
				if (rowsAttribute2 != null)
				{
					rows = Std.parseInt(rowsAttribute2);
				}
				
				// Create section.
				Section s = new Section(layout, layout, rows);
				panel.addSection(s);
				parseSection(toolbar, s, section, actionList, imageManager, false, showDisabled, translation);
			}
		}
		
		/// <summary>
		/// Components are shown regardless of enabled="false" only when showDisabled is exactly
		/// "true". Top-level children other than tab and link are ignored here, which lets panel
		/// definitions sit beside tabs and be reached only through parseTab.
		/// </summary>
		private static void parseToolbar(ToolbarModel toolbar, Hash<object> toolbarDefinition, Hash<Action> actionList, ImageFactory imageFactory, Hash<string> translation)
		{
			// Check if by default the components disabled in the XML should be shown.
			Hash<object> toolbarAttributes = castToHash(toolbarDefinition.get("attrs"));
			bool showDisabled = "true".Equals(toolbarAttributes.get("showDisabled"));
			
			
			//
			// Get the tabs in the definition and parse them.
			Iterator<object> i = castToArray(toolbarDefinition.get("childs")).iterator();
			while (i.hasNext())
			{
				Hash<object> component = castToHash(i.next());
				string nodeName = castToString(component.get("name"));
				if (nodeName.Equals("tab"))
				{
					Hash<object> attributes = castToHash(component.get("attrs"));
					//if tab is disabled and showDisabled is false, ignore it. Otherwise, show it.
					if (!showDisabled && "false".Equals(attributes.get("enabled")))
					{
						continue;
					}
					parseTab(toolbar, toolbarDefinition, component, actionList, imageFactory, showDisabled, translation);
				}
				else if (nodeName.Equals("link"))
				{
					Hash<object> linkHash = createLink(component, imageFactory, translation);
					toolbar.addLink(linkHash);
				}
			}
		}
		
		/// <summary>
		/// A null key stays null, and a key with no entry comes back as itself; for example, "Bold"
		/// with no translation returns "Bold".
		/// </summary>
		private static string translate(string key, Hash<string> translation)
		{
			if (key == null)
			{
				return null;
			}
			string value = translation.get(key);
			if (value == null)
			{
				return key;
			}
			return value;
		}
		
		/// <summary>Builds a fully hashed representation of a XML. Nodes has keys "name", "attrs" (map between attribute name and value, may be empty), "childs" (array of childs, null if node has no content) or "mml" (full MathML content, may be empty). Only one of these two last one is set.
		/// Though is called xmlToHash, actually the Xml element could be calculated from the root or any other node.
		/// </summary>
		/// <param name="element">The element to build the hash.</param>
		/// <returns></returns>
		public static Hash<object> xmlToHash(Xml element)
		{
			Hash<object> result = new Hash<object>();
			result.set("name", element.nodeName);

			// Copy attributes.
			Hash<object> attributes = new Hash<object>();
			Iterator<string> i = element.attributes();
			while (i.hasNext())
			{
				string name = i.next();
				attributes.set(name, WXmlUtils.getAttribute(element, name));
			}
			result.set("attrs", attributes);
			if (element.nodeName.Equals("content")) //special node, we have to extract raw text context
			{
				//do not iterate over children, rather extract the whole content.
				result.set("mml", WXmlUtils.getElementContent(element));
			}
			else
			{
				Array<object> a = new Array<object>();
				// Each child element becomes its own hash, recursively and in document order, and
				// attribute values are copied through WXmlUtils.getAttribute.
				Iterator<Xml> j = element.elements();
				while (j.hasNext())
				{
					a.push( xmlToHash(j.next()));
				}
				result.set("childs", a);
			}
			return result;
		}

	}
}
