/*
 * Keeps the toolbar in step with the formula editor. As an EditorListener it reacts to caret,
 * clipboard and content changes by enabling or disabling copy, cut, paste, undo and redo, toggling
 * bold, italic and autoItalic, and rebuilding a context tab. Each last* field caches the value
 * most recently pushed to the toolbar, so setActionEnabled and setActionToggled are called only
 * when a value changes. The image factory may be null, in which case context tab images are null.
 */
using System;
using com.belrabex.std;
using com.belrabex.editor.formula;
using com.belrabex.editor.formula.box;
using com.belrabex.editor.toolbar;

namespace com.belrabex.editor {
	public class Synchronizer : EditorListener {
		/// <summary>
		/// Caps how many table sections createContextTab adds; with 1, only the first mtable box
		/// from the iterator gets a section.
		/// </summary>
		private const int CONTEXT_MAX_LENGTH = 1;
		private FormulaModel formulaModel = null;
		private ImageFactory imageFactory = null;
		private bool lastAutoItalic;
		private bool lastBold;
		private bool lastCanCopyOrCut;
		private bool lastCanPaste;
		private bool lastCanRedo;
		private bool lastCanUndo;
		private bool lastItalic;
		private ToolbarModel toolbarModel = null;

		public Synchronizer (FormulaModel formulaModel, ToolbarModel toolbarModel, ImageFactory imageFactory) {
			this.formulaModel = formulaModel;
			this.imageFactory = imageFactory;
			this.toolbarModel = toolbarModel;
			// Seeding each cache with the opposite of the current state makes the manage calls
			// below see a change and push the initial enabled state; the style toggles get the
			// same effect through force = true.
			lastCanCopyOrCut = !this.formulaModel.canCopyOrCut ();
			lastCanPaste = !this.formulaModel.canPaste ();
			lastCanRedo = !this.formulaModel.canRedo ();
			lastCanUndo = !this.formulaModel.canUndo ();
			manageCopyAndCutActions ();
			managePasteAction ();
			manageUndoAndRedoActions ();
			manageActions (this.formulaModel.getCurrentStyles (), true);
		}

		#region EditorListener implementation
		public void caretPositionChanged (EditorModelInterface source) {
			manageCopyAndCutActions ();
			// Context tabs are removed and rebuilt on every caret move, so the selected index is
			// saved first and restored afterwards. If fewer tabs remain, the last one is selected;
			// for example, index 5 with 4 tabs left selects index 3.
			int previousIndex = toolbarModel.selectedTabIndex;
			toolbarModel.removeContextTabs ();
			Array<BoxInfo> boxes = formulaModel.getPathsOfBoxes ();
			createContextTab (boxes);
			manageActions (formulaModel.getCurrentStyles (), false);
			int totalTabs = toolbarModel.getTabs ().Length + toolbarModel.getContextTabs ().Length;
			if (totalTabs > previousIndex) {
				toolbarModel.selectTab (previousIndex);
			} else {
				toolbarModel.selectTab (totalTabs - 1);
			}
		}

		public void clipboardChanged (EditorModelInterface source) {
			managePasteAction ();
		}

		public void contentChanged (EditorModelInterface source) {
			manageUndoAndRedoActions ();
		}

		/// <summary>
		/// Style toggles are not refreshed here; they are updated only when caretPositionChanged
		/// calls manageActions.
		/// </summary>
		public void styleChanged (EditorModelInterface source) {
		}
		#endregion

		/// <summary>
		/// A table button's image, or null when the editor has no image factory.
		/// </summary>
		private Image tableImage (string src) {
			return imageFactory == null ? null : imageFactory.getImageBySrc (src);
		}

		/// <summary>
		/// Builds a "Properties" tab with one section of six table buttons, each using the same
		/// string for its label, action id and command. The tab is added to the toolbar only when
		/// at least one section was created, that is, when some box is an mtable.
		/// </summary>
		private void createContextTab (Array<BoxInfo> boxInfoArray) {
			int contextLength = 0;
			Tab tab;
			if (imageFactory == null) {
			    tab = new Tab("Properties", null, null);
			} else {
                tab = new Tab("Properties", imageFactory.getImageBySrc("properties_dark"), imageFactory.getImageBySrc("properties_white"));				
			}
			Iterator<BoxInfo> i = boxInfoArray.iterator();
			while (i.hasNext() && contextLength < CONTEXT_MAX_LENGTH) {
				BoxInfo box = i.next();
				// With a null imageFactory the table buttons are built without images, as the tab
				// above is.
				if (box.tagName.Equals("mtable")) {
					// Layout 0 with 2 rows, the same values parseTabContent uses for a
					// non-horizontal section with the default row count.
					Section section = new Section (0, 0, 2);
					Button b = new Button (toolbarModel, "prependRow", tableImage ("prepend_row"));
					b.action = new Action ("prependRow", "prependRow");
					section.addComponent (b, false);
					b = new Button (toolbarModel, "appendRow", tableImage ("append_row"));
                    b.action = new Action ("appendRow", "appendRow");
					section.addComponent (b, false);
					b = new Button (toolbarModel, "prependColumn", tableImage ("prepend_column"));
                    b.action = new Action ("prependColumn", "prependColumn");
					section.addComponent (b, false);
					b = new Button (toolbarModel, "appendColumn", tableImage ("append_column"));
                    b.action = new Action ("appendColumn", "appendColumn");
					section.addComponent (b, false);
					b = new Button (toolbarModel, "removeRow", tableImage ("remove_row"));
					b.action = new Action ("removeRow", "removeRow");
                    section.addComponent (b, false);
					b = new Button (toolbarModel, "removeColumn", tableImage ("remove_column"));
                    b.action = new Action ("removeColumn", "removeColumn");
					section.addComponent (b, false);
					tab.panel.addSection (section);
					contextLength++;
				}
			}
			if (tab.panel.getNumberOfSections () > 0) {
				toolbarModel.addContextTab (tab);
			}
		}

		/// <summary>
		/// Copy and cut share a single cached flag, so they are always enabled or disabled
		/// together.
		/// </summary>
		private void manageCopyAndCutActions () {
			bool newValue = formulaModel.canCopyOrCut ();
			if (newValue != lastCanCopyOrCut) {
				toolbarModel.setActionEnabled ("copy", newValue);
				toolbarModel.setActionEnabled ("cut", newValue);
				lastCanCopyOrCut = newValue;
			}
		}

		private void managePasteAction () {
			bool newValue = formulaModel.canPaste ();
			if (newValue != lastCanPaste) {
				toolbarModel.setActionEnabled ("paste", newValue);
				lastCanPaste = newValue;
			}
		}

		/// <summary>
		/// A null style changes nothing, and the caches keep their old values; force pushes all
		/// three toggles even when they match the cache.
		/// </summary>
		private void manageActions (BoxStyle style, bool force) {
			if (style == null) {
				return;
			}
			bool newValue = style.isFlag (BoxStyle.BOLD_FLAG);
			if (force || newValue != lastBold) {
				toolbarModel.setActionToggled ("bold", newValue);
				lastBold = newValue;
			}
			newValue = style.isFlag (BoxStyle.ITALIC_FLAG);
			if (force || newValue != lastItalic) {
				toolbarModel.setActionToggled ("italic", newValue);
				lastItalic = newValue;
			}
            //autoItalic when the font style is not masked.
            newValue = !style.isFlagMask (BoxStyle.ITALIC_FLAG);
            if (force || newValue != lastAutoItalic) {
                toolbarModel.setActionToggled ("autoItalic", newValue);
                lastAutoItalic = newValue;
            }

		}

		/// <summary>
		/// Redo and undo are cached separately, and each is pushed only when its own value changes.
		/// </summary>
		private void manageUndoAndRedoActions () {
			bool newValue = formulaModel.canRedo ();
			if (newValue != lastCanRedo) {
				toolbarModel.setActionEnabled ("redo", newValue);
				lastCanRedo = newValue;
			}
			newValue = formulaModel.canUndo ();
			if (newValue != lastCanUndo) {
				toolbarModel.setActionEnabled ("undo", newValue);
				lastCanUndo = newValue;
			}
		}

        public void mathmlSetted(EditorModelInterface source) {
            
        }
    }
}
