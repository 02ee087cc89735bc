/*
 * Supplies default styles for each formula box and overall, with a settable default set, a
 * separate desired set, and per-box updates.
 */
namespace com.belrabex.editor.formula
{
    public interface DefaultStylesProvider {

		com.belrabex.editor.BoxStyle getDefaultStyle(com.belrabex.editor.formula.box.AbstractBox b);

		com.belrabex.editor.BoxStyleInterface getDefaultStyles();
		void setDefaultStyles(com.belrabex.editor.BoxStyleInterface styles);
		com.belrabex.editor.BoxStyleInterface getDesiredDefaultStyles();
		void updateStyles(com.belrabex.editor.formula.box.AbstractBox box);
	}
}
