/*
 * Fronts a FormulaModel as the editor model. It routes toolbar components and named actions to
 * formula operations. After most changes it calls dispatchEvents, which reads the formula's caret,
 * clipboard, content and style change states, resets them, and notifies every listener.
 * beginEventTransaction and endEventTransaction hold these notifications back until the outermost
 * transaction ends. setMathML is asynchronous: it asks a service for the internal form, and the
 * answer arrives in serviceAnswerReceived. The static factories build the toolbar, actions and
 * images from a definition resource in XML or JSON.
 */
using System;
using com.belrabex.std;

namespace com.belrabex.editor {
	public class EditorModel : EditorModelInterface, com.belrabex.editor.toolbar.ToolbarListener, ServiceProviderListener {
		private com.belrabex.std.Hash<Action> actions;
		/// <summary>
		/// Counts open event transactions. dispatchEvents does nothing while it is above zero.
		/// </summary>
		private int eventTransactionSemaphore;
		private com.belrabex.editor.formula.FormulaModel formulaModel;
		private com.belrabex.std.Array<EditorListener> listeners;
		/// <summary>
		/// Set when a service answer has been loaded into the formula. dispatchEvents clears it
		/// when it sends mathmlSetted.
		/// </summary>
		private bool mathmlSetted;
		/// <summary>
		/// Number of setMathML requests whose answer has not arrived yet. isReady reports true only
		/// at zero.
		/// </summary>
		private int remainingCalls;
		private com.belrabex.editor.toolbar.ToolbarModel toolbar;

		/// <summary>
		/// The order matters: formulaModel must exist before the Synchronizer and setParams use it,
		/// and setParams reads the default styles from it.
		/// </summary>
		private EditorModel(com.belrabex.editor.toolbar.ToolbarModel toolbar, com.belrabex.std.Hash<Action> actions, com.belrabex.editor.toolbar.ImageFactory imageFactory, com.belrabex.std.Hash<string> parameters) {
			this.actions = actions;
			this.eventTransactionSemaphore = 0;
			this.listeners = new com.belrabex.std.Array<EditorListener>();
			this.mathmlSetted = false;
			this.remainingCalls = 0;
			this.toolbar = toolbar;
			// Registers this model so componentFired receives the toolbar's button, select and
			// color chooser events.
			this.toolbar.addToolbarListener(this);
			this.formulaModel = new com.belrabex.editor.formula.FormulaModel();
			// The Synchronizer joins formulaModel, toolbar and image factory and is registered as
			// a listener, so it receives every dispatched event.
			Synchronizer a = new Synchronizer(formulaModel, this.toolbar, imageFactory);
			addEditorListener(a);
			if (parameters != null)
				setParams(parameters);
		}
		
		/// <summary>
		/// The built-in names below go straight to formulaModel. Any other name is looked up in the
		/// registered actions.
		/// </summary>
		public void action(string actionName) {
			if (actionName.Equals("undo")) {
				formulaModel.undo();
			} else if (actionName.Equals("redo")) {
				formulaModel.redo();
			} else if (actionName.Equals("bold")) {
				formulaModel.setBold();
			} else if (actionName.Equals("italic")) {
				formulaModel.setItalic();
			} else if (actionName.Equals("autoItalic")) {
				formulaModel.setAutoItalic();
			} else if (actionName.Equals("copy")) {
				formulaModel.copy();
			} else if (actionName.Equals("paste")) {
				formulaModel.paste();
			} else if (actionName.Equals("cut")) {
				formulaModel.cut();
			} else if (actionName.Equals("appendRow")) {
				formulaModel.appendRow();
			} else if (actionName.Equals("prependRow")) {
				formulaModel.prependRow();
			} else if (actionName.Equals("removeRow")) {
				formulaModel.removeRow();
			} else if (actionName.Equals("appendColumn")) {
				formulaModel.appendColumn();
			} else if (actionName.Equals("prependColumn")) {
				formulaModel.prependColumn();
			} else if (actionName.Equals("removeColumn")) {
				formulaModel.removeColumn();
			} else {
				Action a = actions.get(actionName);
				if (a != null) {
					// An insertion action inserts its content. Any other command is run again
					// through this method by its command name, for example a registered action
					// whose command is "undo".
					if (a.command.Equals("insertion")) {
						if (a.isMathML)
							insertMathML(a.content, a.caretOffset);
						else
							insertText(a.content);
					} else {
						action(a.command);
					}
				}
			}
			dispatchEvents();
		}

		/// <summary>
		/// Unlike action, an unrecognized name here returns without dispatching events.
		/// </summary>
		public void actionWithParam(string actionName, string paramValue) {
			if (actionName.Equals("setFontFamily")) {
				formulaModel.setFontFamily(paramValue);
				dispatchEvents();
			} else if (actionName.Equals("setFontSize")) {
				// "inherit" is passed on as size -1. Any other value is converted from CSS pixels,
				// for example "12px".
				int size = paramValue.Equals("inherit") ? -1 : com.belrabex.util.css.CSSUtils.pixelsToInt(paramValue);
				formulaModel.setFontSize(size);
				dispatchEvents();
			} else if (actionName.Equals("setColor")) {
				formulaModel.setColor(paramValue);
				dispatchEvents();
			}
		}

		public void addEditorListener(EditorListener listener) {
			listeners.push(listener);
		}
		
		public void removeEditorListener(EditorListener listener) {
			listeners.remove(listener);
		}

		public void beginEventTransaction() {
			eventTransactionSemaphore++;
		}
		
		public void clearMetricsCache() {
			formulaModel.invalidateAll();
		}

		/// <summary>
		/// Buttons whose action has no id insert their content directly. Buttons with an id run it
		/// through action. Select and color chooser controls pass their current value as the
		/// parameter.
		/// </summary>
		public void componentFired(com.belrabex.editor.toolbar.ToolbarModelInterface source, com.belrabex.editor.toolbar.Component component) {
			if (component is com.belrabex.editor.toolbar.Button) {
				com.belrabex.editor.toolbar.Button b = (com.belrabex.editor.toolbar.Button)component;
				if (b.action != null) {
					if (b.action.id==null) {
						if (b.action.isMathML)
							insertMathML(b.action.content, b.action.caretOffset);
						else
							insertText(b.action.content);
					} else action(b.action.id);
				}
			} else if (component is com.belrabex.editor.toolbar.Select) {
				com.belrabex.editor.toolbar.Select s = (com.belrabex.editor.toolbar.Select)component;
				if (s.action != null) {
					actionWithParam(s.action.id, s.value);
				}
			} else if (component is com.belrabex.editor.toolbar.ColorChooser) {
				com.belrabex.editor.toolbar.ColorChooser s = (com.belrabex.editor.toolbar.ColorChooser) component;
				if (s.action != null) {
					actionWithParam(s.action.id, s.value);
				}
			}
		}

		public void componentUpdated(com.belrabex.editor.toolbar.ToolbarModelInterface source, com.belrabex.editor.toolbar.Component component) {
		}
		
		public void contextTabAdded(com.belrabex.editor.toolbar.ToolbarModelInterface source, com.belrabex.editor.toolbar.Tab tab) {
		}

		/// <summary>
		/// The four states are read first and reset before any listener runs. The notifications
		/// then go out in a fixed order: caret, clipboard, content, style, and finally
		/// mathmlSetted.
		/// </summary>
		private void dispatchEvents() {
			if (eventTransactionSemaphore == 0) {
				bool caret = formulaModel.isCaretPositionChanged();
				bool clip = formulaModel.isClipboardChanged();
				bool content = formulaModel.isContentChanged();
				bool style = formulaModel.isStyleChanged();
				formulaModel.resetStates();
				com.belrabex.std.Iterator<EditorListener> it;
				if (caret) {
					it = listeners.iterator();
					while (it.hasNext())
						it.next().caretPositionChanged(this);
				}
				if (clip) {
					it = listeners.iterator();
					while (it.hasNext())
						it.next().clipboardChanged(this);
				}
				if (content) {
					it = listeners.iterator();
					while (it.hasNext())
						it.next().contentChanged(this);
				}
				if (style) {
					it = listeners.iterator();
					while (it.hasNext())
						it.next().styleChanged(this);
				}
				if (mathmlSetted) {
					mathmlSetted = false;
					it = listeners.iterator();
					while (it.hasNext())
						it.next().mathmlSetted(this);
				}
			}
		}

		/// <summary>
		/// Extra end calls are clamped at zero. Reaching zero sends the notifications that were
		/// held back.
		/// </summary>
		public void endEventTransaction() {
			eventTransactionSemaphore--;
			if (eventTransactionSemaphore < 0) {
				eventTransactionSemaphore = 0;
			}
			dispatchEvents();
		}
		
		public string formulaToStandard(string formula) {
			com.belrabex.editor.formula.StandardMathML sml = new com.belrabex.editor.formula.StandardMathML();
			com.belrabex.std.Xml mml = com.belrabex.util.xml.WXmlUtils.parseXML(formula);
			return sml.formulaToStandard(mml).ToString();
		}

		/// <summary>
		/// Read calls like this one still dispatch events, so change states raised during the call
		/// are reported.
		/// </summary>
		public Rectangle getCaretRectangle() {
			Rectangle res = formulaModel.getCaretRectangle();
			dispatchEvents();
			return res;
		}
		
		public int getFormulaBaseline() {
			return formulaModel.getBaseline();
		}
		
		public int getFormulaHeight() {
			return formulaModel.getHeight();
		}

		public int getFormulaWidth() {
			return formulaModel.getWidth();
		}

		public string getMathML() {
			string res = com.belrabex.util.xml.WXmlUtils.serializeXML(formulaModel.getXml());
			dispatchEvents();
			return res;
		}

		/// <summary>
		/// Only this factory registers the new model with ServiceProvider. The other factories do
		/// not.
		/// </summary>
		public static EditorModelInterface getNewInstance() {
			EditorModelInterface em = getNewInstanceWithParams(null);
			ServiceProvider.addObject(em);
			return em;
		}

		/// <summary>
		/// Loads editor_definition.xml. With no resource, the result has an empty toolbar, no
		/// actions and no image factory. Text starting with "{" is read as JSON, and anything else
		/// as XML.
		/// </summary>
		public static EditorModelInterface getNewInstanceWithParams(com.belrabex.std.Hash<string> parameters) {
			com.belrabex.system.ResourceLoader rl = new com.belrabex.system.ResourceLoader();
			string editorDefinition = rl.loadResource("editor_definition.xml");
			if (editorDefinition == null) {
				return new EditorModel(new com.belrabex.editor.toolbar.ToolbarModel(), new com.belrabex.std.Hash<Action>(), null, parameters);
			} else if (com.belrabex.std.StringTools.StartsWith(editorDefinition, "{")) {
				return getNewInstanceFromJSON(editorDefinition, parameters);
			} else {
				com.belrabex.std.Xml xml = com.belrabex.util.xml.WXmlUtils.parseXML(editorDefinition);
				return getNewInstanceFromXML(xml, parameters);
			}
		}

		public static EditorModelInterface getNewInstanceFromXML(com.belrabex.std.Xml editorDefinition, com.belrabex.std.Hash<string> parameters) {
			if (editorDefinition == null) {
				return new EditorModel(new com.belrabex.editor.toolbar.ToolbarModel(), new com.belrabex.std.Hash<Action>(), null, parameters);
			} else {
				// The editor definition's nodes are searched under the document's first child.
				editorDefinition = editorDefinition.firstChild();
				com.belrabex.std.Array<com.belrabex.std.Xml> toolbarA = com.belrabex.util.xml.WXmlUtils.getElementsByTagName(editorDefinition.iterator(), "toolbar");
				if (toolbarA.Length == 0)
					throw new com.belrabex.std.Error("There is not a \"toolbar\" node in the editor definition.");
				com.belrabex.std.Array<com.belrabex.std.Xml> imagesA = com.belrabex.util.xml.WXmlUtils.getElementsByTagName(editorDefinition.iterator(), "images");
				if (imagesA.Length == 0)
					throw new com.belrabex.std.Error("There is not an \"images\" node in the editor definition.");
				// The image factory is built before the actions because parseActionsFromXML uses
				// it. Only the first of each "toolbar", "images" and "actions" node is used.
				com.belrabex.editor.toolbar.ImageFactory imageFactory = com.belrabex.editor.toolbar.ImageFactory.getNewInstanceFromXML(imagesA[0]);
				com.belrabex.std.Array<com.belrabex.std.Xml> auxActions = com.belrabex.util.xml.WXmlUtils.getElementsByTagName(editorDefinition.iterator(), "actions");
				if (auxActions.Length == 0)
					throw new com.belrabex.std.Error("There is not a \"actions\" node in the editor definition.");
				com.belrabex.std.Xml actions = auxActions[0];
				com.belrabex.std.Hash<Action> actionsHash = ModelFactory.parseActionsFromXML(actions, imageFactory);
				com.belrabex.editor.toolbar.ToolbarModel toolbarModel = ModelFactory.createToolbarFromXML(toolbarA[0], actionsHash, imageFactory, parameters);
				return new EditorModel(toolbarModel, actionsHash, imageFactory, parameters);
			}
		}

		public static EditorModelInterface getNewInstanceFromJSON(string stringEditorDefinition, com.belrabex.std.Hash<string> parameters) {
			object jsonEditorDefinition = com.belrabex.system.JSONUtils.jsonToObject(stringEditorDefinition);
			Hash<object> editorDefinition = (Hash<object>)com.belrabex.system.JSONUtils.serialize(jsonEditorDefinition);
			// Reads the top-level "childs" nodes by name. A later node with the same name
			// overwrites an earlier one.
			Iterator<object> it = ((Array<object>)editorDefinition.get("childs")).iterator();

			com.belrabex.editor.toolbar.ImageFactory imageFactory = null;
			Hash<Action> actionsHash = null;
			Hash<object> toolbarModel = null;
			while (it.hasNext()) {
				Hash<object> node = (Hash<object>)it.next();
				string name = (string)node.get("name");
				if (name.Equals("images")) {
					imageFactory = new com.belrabex.editor.toolbar.ImageFactory(node);
				} else if (name.Equals("actions")) {
					// Uses whatever image factory exists at this point. If "actions" appears
					// before "images" in the JSON, it receives null.
					actionsHash = ModelFactory.parseActions(node, imageFactory);
				} else if (name.Equals("toolbar")) {
					toolbarModel = node;
				}
			}
			// If a node is missing, its variable is still null when passed here.
			com.belrabex.editor.toolbar.ToolbarModel theToolbarModel = ModelFactory.createToolbar(toolbarModel, actionsHash, imageFactory, parameters);
			return new EditorModel(theToolbarModel, actionsHash, imageFactory, parameters);
		}
		
		public int getPositionFromPoint(int x, int y) {
			int res = formulaModel.getPositionFromPoint(x, y);
			dispatchEvents();
			return res;
		}

		public com.belrabex.std.Array<Rectangle> getSelectionRectangles() {
			com.belrabex.std.Array<Rectangle> res = formulaModel.getSelectionRectangles();
			dispatchEvents();
			return res;
		}

		public com.belrabex.editor.toolbar.ToolbarModelInterface getToolbarModel() {
			return toolbar;
		}

		public bool handleKeyEvent(int keyCode, bool shiftKey, bool ctrlKey) {
			bool res = false;
			// Shift+Space runs the registered "thinSpace" action instead of passing the key to the
			// formula.
			if (shiftKey && keyCode == 32) { //WKeyCode.VK_SPACE = 32
				action("thinSpace");
				res = true;
			} else {
				res = formulaModel.handleKeyEvent(keyCode, shiftKey, ctrlKey);
			}
			dispatchEvents();
			return res;
		}
		
		/// <summary>
		/// Claims every Ctrl combination and Shift+Space, without asking the formula model.
		/// </summary>
		public bool keyEventIsHandled(int keyCode, bool shiftKey, bool ctrlKey) {
			return ctrlKey || (shiftKey && keyCode == 32); //WKeyCode.VK_SPACE = 32
		}

		public void insertMathML(string mathml, int caretOffset) {
			formulaModel.insertMathML(mathml, caretOffset);
			dispatchEvents();
		}
		
		public void insertText(string text) {
			formulaModel.insertText(text);
			dispatchEvents();
		}

		public bool isFormulaEmpty() {
			return formulaModel.isEmpty();
		}

		public bool isRecalcNeeded() {
			return formulaModel.isRecalcNeeded();
		}

		public void paint(GraphicsContext graphicsContext) {
			formulaModel.paint(graphicsContext);
			dispatchEvents();
		}

		public void recalc(GraphicsContext graphicsContext) {
			formulaModel.recalc(graphicsContext);
		}
		
		public void registerAction(Action action) {
			actions.set(action.id, action);
		}
		
		public void reset() {
			formulaModel.reset();
		}
		
		public void selectWord(int caretPosition) {
			formulaModel.selectWord(caretPosition);
			dispatchEvents();
		}

		public void setCaret(int caretBegin, int length) {
			formulaModel.setCaret(caretBegin, length);
			dispatchEvents();
		}
		
		public void setMathML(string mathml) {
			// Incremented before the call, so the counter stays correct even if the answer arrives
			// during callService.
			remainingCalls++;
			com.belrabex.std.Hash<string> p = new com.belrabex.std.Hash<string>();
			p.set("mml", mathml);
			// This model is the callback. The converted XML arrives in serviceAnswerReceived, not
			// here.
			ServiceProvider.callService("mathml2internal", p, this);
		}

		public string standardToFormula(string standard) {
			com.belrabex.editor.formula.StandardMathML sml = new com.belrabex.editor.formula.StandardMathML();
			com.belrabex.std.Xml mml = com.belrabex.util.xml.WXmlUtils.parseXML(standard);
			return sml.standardToFormula(mml).ToString();
		}

		public void tabChanged(com.belrabex.editor.toolbar.ToolbarModelInterface source, int from, int to) {
		}
		
		public void tabRemoved(com.belrabex.editor.toolbar.ToolbarModelInterface source, int index) {
		}

		public int getCaret() {
			return formulaModel.getCaret();
		}

		public int getCaretLength() {
			return formulaModel.getCaretLength();
		}

		public void setDefaultStyles(BoxStyleInterface c) {
			formulaModel.setDefaultStyles(c);
			dispatchEvents();
		}
		
		public BoxStyleInterface getDefaultStyles() {
			return formulaModel.getDefaultStyles();
		}

		public BoxStyleInterface getDesiredDefaultStyles() {
			return formulaModel.getDesiredDefaultStyles();
		}

		/// <summary>
		/// The incoming style is copied into a new BoxStyle before it reaches the formula model.
		/// </summary>
		public void setSelectionStyles(BoxStyleInterface s) {
			BoxStyle style = BoxStyle.newBoxStyle(s);
			formulaModel.setSelectionStyle(style);
			dispatchEvents();
		}
		
		public BoxStyleInterface getCurrentStyles() {
			return formulaModel.getCurrentStyles();
		}
		
		public BoxStyleInterface getCurrentActualStyles() {
			return formulaModel.getCurrentActualStyles();
		}

		/// <summary>
		/// The key iterator is taken before the styles are applied. The parameters first update a
		/// copy of the default styles, and "mml" is then loaded through setMathML.
		/// </summary>
		public void setParams(com.belrabex.std.Hash<string> parameters) {
			com.belrabex.std.Iterator<string> keys = parameters.keys();
			BoxStyle d = BoxStyle.newBoxStyle(getDefaultStyles());
			d.setParams(parameters);
			setDefaultStyles(d);
			while (keys.hasNext()) {
				string key = keys.next();
				if ("mml".Equals(key)) {
					setMathML(parameters.get(key));
				}
			}
		}

		/// <summary>
		/// The service name and parameters are not checked. Every answer is parsed as formula XML,
		/// marks one pending call done, and triggers mathmlSetted on dispatch.
		/// </summary>
		public void serviceAnswerReceived(string serviceName, com.belrabex.std.Hash<string> parameters, string answer) {
			formulaModel.setXml(com.belrabex.util.xml.WXmlUtils.parseXML(answer));
			remainingCalls--;
			mathmlSetted = true;
			dispatchEvents();
		}

		public bool isReady() {
			return remainingCalls == 0;
		}
	}
}
