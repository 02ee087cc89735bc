/*
 * Holds the style of a formula box: color, script level, display style, proportional size, pixel
 * size, font family, and italic and bold bits. Each property counts only when its bit is set in
 * flagsMask, so a style can leave a property unset and inherit it. join and joinMe overlay one
 * style on another, while remove, removeEqual and restrict drop properties and then call
 * normalizeMask. Bits 16 and up of a mask are remove requests. In joinMe they clear the matching
 * low bit.
 */
namespace com.belrabex.editor {
	public class BoxStyle : BoxStyleInterface {
		public const int COLOR_FLAG = 1;
		public const int SCRIPT_LEVEL_FLAG = 2;
		public const int PROPORTIONAL_SIZE_FLAG = 4;
		public const int ITALIC_FLAG = 8;
		public const int BOLD_FLAG = 16;
		public const int PIXELS_SIZE_FLAG = 32;
		public const int DISPLAY_STYLE_FLAG = 64;
		public const int FONT_FAMILY_FLAG = 128;
		/// <summary>
		/// This is a shift count, not a property bit, even though it equals BOLD_FLAG. Shifting a
		/// mask right by it turns each remove bit into the property bit it removes.
		/// </summary>
		public const int BIT_REMOVE_FLAG = 16;
		/// <summary>
		/// Each REMOVE_* constant is its property flag shifted left by 16. For example, 16 &lt;&lt;
		/// 16 = 1048576 is REMOVE_BOLD_FLAG.
		/// </summary>
		public const int FIRST_REMOVE_FLAG = 65536;
		public const int REMOVE_ITALIC_FLAG = 524288;
		public const int REMOVE_BOLD_FLAG = 1048576;
		public const int REMOVE_PIXELS_SIZE_FLAG = 2097152;
		public const int REMOVE_FONT_FAMILY_FLAG = 8388608;
		/// <summary>
		/// Proportional font size. It is meaningful only while PROPORTIONAL_SIZE_FLAG is in
		/// flagsMask.
		/// </summary>
		private double p;
		private int scriptLevel;
		private bool displayStyle;
		private int color;
		private int fontSize;
		private string fontFamily;
		/// <summary>
		/// Values of the ITALIC_FLAG and BOLD_FLAG bits. isFlag reads a bit as set only when
		/// flagsMask also holds it.
		/// </summary>
		private int flags;
		/// <summary>
		/// Marks which properties this style defines. The upper 16 bits may carry remove requests.
		/// </summary>
		private int flagsMask;
		
		/// <summary>
		/// These defaults match the ones normalizeMask restores, so a fresh style and a normalized
		/// style with an empty mask compare equal in equalStyle.
		/// </summary>
		public BoxStyle() {
			p = 0.0;
			scriptLevel = 0;
			color = 0;
			fontFamily = null;
			flags = 0;
			flagsMask = 0;
			fontSize = 0;
			displayStyle = true;
		}

		/// <summary>
		/// Returns a style whose only defined property is the proportional size.
		/// </summary>
		public static BoxStyle newFontSizeP(double p) {
			BoxStyle a = new BoxStyle();
			a.setP(p);
			return a;
		}

		/// <summary>
		/// Copies every field as it stands, including any remove bits in the mask, without
		/// normalizing.
		/// </summary>
		public static BoxStyle newBoxStyle(BoxStyleInterface b0) {
			BoxStyle a = new BoxStyle();
			a.p = b0.getP();
			a.scriptLevel = b0.getScriptLevel();
			a.fontFamily = b0.getFontFamily();
			a.fontSize = b0.getFontSize();
			a.color = b0.getColor();
			a.flags = b0.getFlags();
			a.flagsMask = b0.getFlagsMask();
			a.displayStyle = b0.getDisplayStyle();
			return a;
		}
		
		/// <summary>
		/// Compares raw fields, so two styles that define the same properties but keep different
		/// stale values in unmasked fields are unequal.
		/// </summary>
		public bool equalStyle(BoxStyle style) {
			return style.p == p && style.scriptLevel == scriptLevel && equalStrings(style.fontFamily, fontFamily) && style.fontSize==fontSize
				&& style.color == color && style.flags == flags && style.flagsMask == flagsMask && style.displayStyle == displayStyle;
		}
		
		public BoxStyle cloneStyle() {
			return newBoxStyle(this);
		}
		
		/** Computes the join of two styles. The result is a new style. */
		public static BoxStyle join(BoxStyleInterface a1, BoxStyleInterface a2) {
			// Works on a copy, so neither argument is changed.
			BoxStyle res = newBoxStyle(a1);
			res.joinMe(a2);
			return res;
		}

		/** Joins this style with the given one, all changes are made on this style. */
		public void joinMe(BoxStyleInterface style) {
			// Only properties defined in the incoming style's mask overwrite this style. The
			// others are kept.
			if (style.isFlagMask(COLOR_FLAG))
				color = style.getColor();
			if (style.isFlagMask(SCRIPT_LEVEL_FLAG))
				scriptLevel = style.getScriptLevel();
			if (style.isFlagMask(DISPLAY_STYLE_FLAG))
				displayStyle = style.getDisplayStyle();
			if (style.isFlagMask(PROPORTIONAL_SIZE_FLAG))
				p = style.getP();
			if (style.isFlagMask(PIXELS_SIZE_FLAG))
				fontSize = style.getFontSize();
			if (style.isFlagMask(FONT_FAMILY_FLAG))
				fontFamily = style.getFontFamily();
			// Takes the incoming mask before applying removals, so a property both set and removed
			// ends up removed.
			flagsMask |= style.getFlagsMask();
			// Clears this style's bits under the incoming mask, then ORs in the incoming flags.
			// For example, flags BOLD|ITALIC joined with mask BOLD and flags 0 gives ITALIC.
			flags = copyFlags(flags, style.getFlags(), style.getFlagsMask());
			// For example, an incoming mask holding REMOVE_BOLD_FLAG shifts to 16, so bold is
			// cleared from both flagsMask and flags. The removed property's stored value is left
			// as it is here.
			int removeFlagsMask = style.getFlagsMask() >> BIT_REMOVE_FLAG;
			if (removeFlagsMask != 0) {
				flagsMask &= ~removeFlagsMask;
				flags &= ~removeFlagsMask;
				// Drops every remove bit, so they are not carried in this style's mask after a
				// removal.
				flagsMask &= 0xffff;
			}
		}

		public static BoxStyle remove(BoxStyleInterface a1, BoxStyleInterface a2) {
			BoxStyle res = newBoxStyle(a1);
			res.restrict(a2, true);
			return res;
		}

		/**
		* finds the style that should be removed from a1 if a2 is added
		*/
		public static BoxStyle removeEqual(BoxStyleInterface a1, BoxStyleInterface a2) {
			// A property is dropped from the copy of a1 only when a2 defines it with the same
			// value. Properties that differ stay.
			BoxStyle res = newBoxStyle(a1);
			if (a2.isFlagMask(COLOR_FLAG) && a1.getColor() == a2.getColor())
				res.flagsMask &= ~COLOR_FLAG;
			if (a2.isFlagMask(SCRIPT_LEVEL_FLAG) && a1.getScriptLevel() == a2.getScriptLevel())
				res.flagsMask &= ~SCRIPT_LEVEL_FLAG;
			if (a2.isFlagMask(DISPLAY_STYLE_FLAG) && a1.getDisplayStyle() == a2.getDisplayStyle())
				res.flagsMask &= ~DISPLAY_STYLE_FLAG;
			if (a2.isFlagMask(PROPORTIONAL_SIZE_FLAG) && a1.getP() == a2.getP())
				res.flagsMask &= ~PROPORTIONAL_SIZE_FLAG;
			if (a2.isFlagMask(PIXELS_SIZE_FLAG) && a1.getFontSize() == a2.getFontSize())
				res.flagsMask &= ~PIXELS_SIZE_FLAG;
			if (a2.isFlagMask(FONT_FAMILY_FLAG) && equalStrings(a1.getFontFamily(), a2.getFontFamily()))
				res.flagsMask &= ~FONT_FAMILY_FLAG;
			// The XOR is zero where a1 and a2 agree, so this clears italic or bold from the mask
			// when a2 defines that bit with the same state as a1.
			res.flagsMask &= ~(a2.getFlagsMask() & ~(a1.getFlags() ^ a2.getFlags()) & (ITALIC_FLAG | BOLD_FLAG));
			res.normalizeMask();
			return res;
		}

		/// <summary>
		/// When inverse is true, every property a2 defines is dropped. Otherwise only the
		/// properties a2 defines are kept.
		/// </summary>
		public void restrict(BoxStyleInterface a2, bool inverse) {
			if (inverse)
				flagsMask &= ~a2.getFlagsMask();
			else
				flagsMask &= a2.getFlagsMask();
			normalizeMask();
		}

		/// <summary>
		/// Clears flag bits outside the mask and resets every undefined property to its constructor
		/// default. This is what lets equalStyle treat styles with the same defined values as
		/// equal.
		/// </summary>
		public void normalizeMask() {
			flags &= flagsMask;
			if (!isFlagMask(COLOR_FLAG))
				color = 0;
			if (!isFlagMask(SCRIPT_LEVEL_FLAG))
				scriptLevel = 0;
			if (!isFlagMask(PROPORTIONAL_SIZE_FLAG))
				p = 0;
			if (!isFlagMask(PIXELS_SIZE_FLAG))
				fontSize = 0;
			if (!isFlagMask(DISPLAY_STYLE_FLAG))
				displayStyle = true;
			if (!isFlagMask(FONT_FAMILY_FLAG))
				fontFamily = null;
		}

		public void removeFromFlag(int flag) {
			flagsMask &= ~flag;
			normalizeMask();
		}

		public bool isFlagMask(int flag) {
			return (flagsMask & flag) != 0;
		}

		/// <summary>
		/// The source flags are ORed in unmasked, so any source bits outside flagsMask are also set
		/// in the result.
		/// </summary>
		public static int copyFlags(int flagsDest, int flagsSrc, int flagsMask) {
			flagsDest &= ~flagsMask;
			flagsDest |= flagsSrc;
			return flagsDest;
		}

		// ****************************** Getters and setters *********************

		public double getP() {
			return p;
		}

		public void setP(double p) {
			this.p = p;
			flagsMask |= PROPORTIONAL_SIZE_FLAG;
		}

		public int getScriptLevel() {
			return scriptLevel;
		}

		public void setScriptLevel(int scriptLevel) {
			this.scriptLevel = scriptLevel;
			flagsMask |= SCRIPT_LEVEL_FLAG;
		}

		public void setDisplayStyle(bool displayStyle) {
			this.displayStyle = displayStyle;
			flagsMask |= DISPLAY_STYLE_FLAG;
		}

		public int getColor() {
			return color;
		}

		public void setColor(int color) {
			this.color = color;
			flagsMask |= COLOR_FLAG;
		}

		/// <summary>
		/// Setting either state marks the flag as defined. Passing false therefore records an
		/// explicit "not bold" or "not italic" rather than leaving it unset.
		/// </summary>
		public void setFlag(int flag, bool state) {
			if (state)
				flags |= flag;
			else
				flags &= ~flag;
			flagsMask |= flag;
		}

		public bool isFlag(int flag) {
			return (flags & flag & flagsMask) != 0;
		}

		public string getFontFamily() {
			return fontFamily;
		}

		public void setFontFamily(string fontFamily) {
			this.fontFamily = fontFamily;
			flagsMask |= FONT_FAMILY_FLAG;
		}

		public int getFontSize() {
			return fontSize;
		}

		public void setFontSize(int size) {
			this.fontSize = size;
			flagsMask |= PIXELS_SIZE_FLAG;
		}

		public int getFlags() {
			return flags;
		}

		public int getFlagsMask() {
			return flagsMask;
		}

		public bool getDisplayStyle() {
			return displayStyle;
		}

		/// <summary>
		/// backgroundColor is accepted but changes nothing. Keys that are not matched are ignored.
		/// </summary>
		public void setParam(string key, string value) {
			if ("backgroundColor".Equals(key)) {
			} else if ("color".Equals(key)) {
				setColor(com.belrabex.util.css.CSSUtils.colorToInt(value));
			} else if ("fontFamily".Equals(key)) {
				setFontFamily(value);
			}
			if ("fontSize".Equals(key)) {
				setFontSize(com.belrabex.util.css.CSSUtils.pixelsToInt(value));
			}
			if ("fontStyle".Equals(key)) {
				// Any value other than exactly "italic" defines italic as off. The same holds for
				// "bold" below.
				setFlag(ITALIC_FLAG, value.Equals("italic"));
			}
			if ("fontWeight".Equals(key)) {
				setFlag(BOLD_FLAG, value.Equals("bold"));
			}
		}

		/// <summary>
		/// Exports only pixel size and font family, for example fontSize 12 becomes "12px". Other
		/// properties are not written.
		/// </summary>
		public static com.belrabex.std.Hash<string> getParams(BoxStyleInterface style) {
			com.belrabex.std.Hash<string> result = new com.belrabex.std.Hash<string>();
			if (style.isFlagMask(PIXELS_SIZE_FLAG)) {
				result.set("fontSize", "" + style.getFontSize() + "px");
			}
			if (style.isFlagMask(FONT_FAMILY_FLAG)) {
				result.set("fontFamily", style.getFontFamily());
			}
			return result;
		}

		public void setParams(com.belrabex.std.Hash<string> parameters) {
			com.belrabex.std.Iterator<string> keys = parameters.keys();
			while (keys.hasNext()) {
				string key = keys.next();
				setParam(key, parameters.get(key));
			}
		}

		/// <summary>
		/// Two null strings are equal, and a null and a non-null string are unequal.
		/// </summary>
		private static bool equalStrings(string s1, string s2) {
			return s1 == s2 || (s1 != null && s1.Equals(s2));
		}
	}
}
