/*
 * Exposes a box's style values, such as color, font family and size, script level, display style
 * and flag bits.
 */
namespace com.belrabex.editor
{
    public interface BoxStyleInterface {

		bool isFlagMask(int flag);
		bool isFlag(int flag);
		int getColor();
		void setColor(int c);
		double getP();
		string getFontFamily();
		int getFontSize();
		int getScriptLevel();
		bool getDisplayStyle();
		int getFlags();
		int getFlagsMask();
	}
}
