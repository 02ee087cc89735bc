/*
 * Chooses a font for each character: bracket fonts first, then the first registered font whose
 * range covers it, and finally the style's font family. The registry is static and shared by all
 * instances. After beginIterateFont, each nextIterateFont call that returns true advances to the
 * next run of characters that share a font, which getIterateString and getIterateCurrentFont then
 * expose.
 */
using System;
using com.belrabex.std;

namespace com.belrabex.editor {
	public class FontHelper {
		/// <summary>
		/// Both registries keep insertion order in the list. A later font with the same name
		/// replaces only the name lookup entry.
		/// </summary>
		static private com.belrabex.std.Array<DeviceFont> fonts = new com.belrabex.std.Array<DeviceFont>();
		static private com.belrabex.std.Hash<DeviceFont> hashFont = new com.belrabex.std.Hash<DeviceFont>();
		static private DeviceFont bracketsLarge;
		static private DeviceFont bracketsSmall;
		private bool smaller;
		private string currentStr;
		private string currentFont;
		private BoxStyleInterface currentStyle;
		private int currentPos;
		private int currentLast;
		
		public FontHelper() {}
		
		public string computeFont(BoxStyleInterface s, char c) {
			string r = getBrackets(s,c);
			if (r != null) return r;

			// The first registered font that can display c wins, including bracket fonts, since
			// these are registered too.
			for(int i = 0; i < fonts.Length; i++) {
				DeviceFont df = fonts.get(i);
				if (df.canDisplay(s, c)) return(df.name);
			}
			
			return s.getFontFamily();
		}
		
		private string getBrackets(BoxStyleInterface s, char c) 
		{
			// When smaller is off and both bracket fonts cover c, the large one is used. Otherwise
			// a covering small font is preferred.
			bool small = bracketsSmall == null ? false : bracketsSmall.canDisplay(s,c);
			bool large = bracketsLarge == null ? false : bracketsLarge.canDisplay(s,c);
			if (small && ! (!smaller && large)) return(bracketsSmall.name);
			if (large) return(bracketsLarge.name);
			return(null);
		}
		
		public static void setBracketsSmall(DeviceFont df) {
			addFont(df);
			bracketsSmall = df;
		}
		
		public static void setBracketsLarge(DeviceFont df) {
			addFont(df);
			bracketsLarge = df;
		}
		
		public void setBracketsSmaller(bool b) {
			smaller = b;
		}
		
		
		/** Registers a new font. */
		
		public static void addFont(DeviceFont df) {
			fonts.push(df);
			hashFont.set(df.name, df);
		}
		
		public static DeviceFont getFont(string name) {
			return hashFont.get(name);
		}
		
		/// <summary>
		/// Position -1 marks the iteration as not started. This matters for the empty-string case.
		/// </summary>
		public void beginIterateFont(BoxStyleInterface s, string str) {
			currentStr = str;
			currentStyle = s;
			currentLast = 0;
			currentPos = -1;
		}
		
		public bool nextIterateFont() {
			// An empty string yields one run whose font is chosen for 'x'. The next call then
			// returns false.
			if (currentStr.Length == 0) {
				/* nothing to iterate */
				if (currentPos == 0) return false;
				currentFont = computeFont(currentStyle, 'x');
				currentPos = 0;
				currentLast = 0;
				return true;
			}
			
			if (currentLast >= currentStr.Length) return false;
			string f0 = computeFont(currentStyle, currentStr[currentLast]);
			string f = f0;
			currentPos = currentLast;
			currentLast++;
			while (currentLast < currentStr.Length) {
				f = computeFont(currentStyle, currentStr[currentLast]);
				// Null fonts are compared by reference, so a null and a named font split the run.
				// For example, "ab" with one font for both gives a single run "ab".
				if (f != null && f0 != null) {
					if(!f.Equals(f0)) {
						break;
					}
				} else {
					if (f != f0) {
						break;
					}
				}
				currentLast++;
			}
			currentFont = f0;
			return true;
		}
		
		/// <summary>
		/// Returns the characters from currentPos up to, but not including, currentLast.
		/// </summary>
		public string getIterateString() {
			return currentStr.Substring(currentPos, currentLast - currentPos);
		}
		
		public string getIterateCurrentFont() {
			return currentFont;
		}
		
		/**
		 * m0 is the matrix of metrics of font f0 and there are metrics for char c1
		 * we return metrics for font f.
		 */
		public int[] mergeMetrics(int[] m0, int[] m) {
			/* its faster to do nothing */
			return m0;
		}
	}
}
