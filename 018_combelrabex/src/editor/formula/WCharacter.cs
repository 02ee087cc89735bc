using com.belrabex.common;

namespace com.belrabex.editor.formula
{
    /// <summary>
	/// This class cotains the character methods used buy the editor. It allows the classification of UNICODE characters
	/// and defines the stylistic guidelines used to implement the UI.
	/// </summary>
	public class WCharacter
	{
        /// <summary>
        /// The L shaped line of <code>√</code>
        /// </summary>
		public static int ROOT = '\uf100'; // stretchy, was √.

        /// <summary>
        /// The vertical line of the <code>√</code>.
        /// </summary>
		public static int ROOT_VERTICAL = '\uf11f'; // stretchy, was |

        /// <summary>
        /// The small line of the <code>√</code>.
        /// </summary>
		public static int ROOT_NO_TAIL = '\uf120'; // part of ROOT, was S

        /// <summary>
        /// The vertical part of the small line of <code>√</code>
        /// </summary>
		public static int ROOT_NO_TAIL_VERTICAL = '\uf13f';  // S vertical part. Only usefull with little roots. Not used now.
		
		public static int ROOT_LEFT_TAIL = '\uf140'; // part of ROOT, was _
		
		public static int ROOT_VERTICAL_LINE = '\uf141'; // just the line, width of 1

        /// <summary>
        /// The left round bracket.
        /// </summary>
		public static int ROUND_BRACKET_LEFT = 0x28;
		
		public static int ROUND_BRACKET_RIGHT = 0x29;
		
		public static int SQUARE_BRACKET_LEFT = 0x5b;
		
		public static int SQUARE_BRACKET_RIGHT = 0x5d;

        /// <summary>
        /// the left curly bracket: <code>{</code>
        /// </summary>
		public static int CURLY_BRACKET_LEFT = '{';
		
		public static int CURLY_BRACKET_RIGHT = '}';

		public static int VERTICAL_BAR = '|';
        
		public static int LEFTWARDS_ARROW = '\u2190';
		
		public static int RIGHTWARDS_ARROW = '\u2192';
		
		public static int LEFTRIGHT_ARROW = '\u2194';
        
		public static int CURLY_BRACKET_TOP = '\u23de'; // in font Symbol &#xf8fa;
		
		public static int CURLY_BRACKET_BOTTOM = '\u23df';  // in font Symbol &#xf8fb;

		private static int[]binaryOps = new int[]{0x002b,0x002d,0x002f,0x00b1,0x00b7,0x00d7,0x00f7,0x2022,0x2212,0x2213,0x2214,
				0x2216,0x2217,0x2218,0x2227,0x2228,0x2229,0x222a,0x2238,0x2240,0x228e,0x2293,0x2294,0x2295,0x2296,0x2297,0x2298,0x2299,
				0x229a,0x229b,0x229d,0x229e,0x229f,0x22a0,0x22a1,0x22ba,0x22bb,0x22c4,0x22c5,0x22c6,0x22c7,0x22c9,0x22ca,0x22cb,0x22cc,
				0x22ce,0x22cf,0x22d2,0x22d3,0x2306,0x233d,0x25cb,0x29b6,0x2a25,0x2a2a,0x2a2d,0x2a2e,0x2a2f,0x2a34,0x2a35,0x2a3c,0x2a3f,
				0x2a53,0x2a54,0x2a55,0x2a56,0x2a5e,0x2a5f,0x2a63};

		private static int[]relations = new int[]{0x003c,0x003d,0x003e,0x2190,0x2191,0x2192,0x2193,0x2194,0x2195,0x2196,0x2197,
				0x2198,0x2199,0x219a,0x219b,0x219c,0x219d,0x219e,0x21a0,0x21a2,0x21a3,0x21a6,0x21a9,0x21aa,0x21ab,0x21ac,
				0x21ad,0x21ae,0x21b0,0x21b1,0x21b3,0x21b6,0x21b7,0x21bc,0x21bd,0x21be,0x21bf,0x21c0,0x21c1,0x21c2,0x21c3,0x21c4,
				0x21c5,0x21c6,0x21c7,0x21c8,0x21c9,0x21ca,0x21cb,0x21cc,0x21cd,0x21ce,0x21cf,0x21d0,0x21d1,0x21d2,0x21d3,0x21d4,
				0x21d5,0x21da,0x21db,0x21dd,0x21f5,0x2208,0x2209,0x220b,0x220c,0x221d,0x2223,0x2224,0x2225,0x2226,0x223c,0x223d,
				0x2241,0x2242,0x2243,0x2244,0x2245,0x2246,0x2247,0x2248,0x2249,0x224a,0x224b,0x224d,0x224e,0x224f,0x2250,0x2251,
				0x2252,0x2253,0x2254,0x2255,0x2256,0x2257,0x2259,0x225a,0x225b,0x225c,0x225f,0x2260,0x2261,0x2262,0x2264,0x2265,
				0x2266,0x2267,0x2268,0x2269,0x226a,0x226b,0x226c,0x226e,0x226f,0x2270,0x2271,0x2272,0x2273,0x2274,0x2275,0x2276,
				0x2277,0x2278,0x2279,0x227a,0x227b,0x227c,0x227d,0x227e,0x227f,0x2280,0x2281,0x2282,0x2283,0x2284,0x2285,0x2286,
				0x2287,0x2288,0x2289,0x228a,0x228b,0x228f,0x2290,0x2291,0x2292,0x22a2,0x22a3,0x22a5,0x22a7,0x22a8,0x22a9,0x22aa,
				0x22ab,0x22ac,0x22ad,0x22ae,0x22af,0x22b2,0x22b3,0x22b4,0x22b5,0x22b6,0x22b7,0x22b8,0x22c8,0x22cd,0x22d0,0x22d1,
				0x22d6,0x22d7,0x22d8,0x22d9,0x22da,0x22db,0x22de,0x22df,0x22e2,0x22e3,0x22e6,0x22e7,0x22e8,0x22e9,0x22ea,0x22eb,
				0x22ec,0x22ed,0x2322,0x2323,0x23a3,0x27f5,0x27f6,0x27f7,0x27f8,0x27f9,0x27fa,0x27fc,0x27ff,0x2905,0x2912,0x2913,
				0x2923,0x2924,0x2925,0x2926,0x2927,0x2928,0x2929,0x292a,0x2933,0x2936,0x2937,0x2940,0x2941,0x2942,0x2944,0x2947,
				0x294e,0x294f,0x2950,0x2951,0x2952,0x2953,0x2954,0x2955,0x2956,0x2957,0x2958,0x2959,0x295a,0x295b,0x295c,0x295d,
				0x295e,0x295f,0x2960,0x2961,0x296e,0x296f,0x2970,0x297c,0x297d,0x2a75,0x2a7d,0x2a7e,0x2a85,0x2a86,0x2a87,0x2a88,
				0x2a89,0x2a8a,0x2a8b,0x2a8c,0x2a95,0x2a96,0x2a9d,0x2a9e,0x2aa1,0x2aa2,0x2aaf,0x2ab0,0x2ab5,0x2ab6,0x2ab7,0x2ab8,
				0x2ab9,0x2aba,0x2ac5,0x2ac6,0x2acb,0x2acc,0x2aeb,0x2afd};
						
		private static int[]largeOps = new int[]{0x220f,0x2210,0x2211,0x22c0,0x22c1,0x22c2,0x22c3,0x2a04,0x2a05,
				0x2a06,0x2a07,0x2a08};

		private static int[]veryLargeOps = new int[]{0x222b,0x222c,0x222d,0x222e,0x222f,0x2230,0x2231,0x2232,0x2233,
				0x2a0b,0x2a0c,0x2a0d,0x2a0e,0x2a0f,0x2a10,0x2a16,0x2a17,0x2a18,0x2a19,0x2a1a,0x2a1b,0x2a1c};				

        /// <summary>
        /// Returns true if the UNICODE character <code>c</code> is digit. It should be returned true for arabic, traditional and simplified chinese digits.
        /// </summary>
        /// <param name="c">The UNICODE character.</param>
        /// <returns>True if the character is a digit.</returns>
        public static bool isDigit(int c)
        {
            if (0x30 <= c && c <= 0x039) return true; // 0 - 9
            if (0x0660 <= c && c <= 0x0669) return true; // 660-669 means ٠١٢٣٤٥٦٧٨٩
            if (0x06F0 <= c && c <= 0x06F9) return true; // 6F0-6F9 means ۰۱٢۳٤۵٦۷۸۹
            return false;
        }

        /// <summary>
        /// Returns true if the UNICODE character <code>c</code> is either an identifier: a number, a letter or a character that
        /// can be used as an identifier. For example this method returns true for '%', '&amp;',... as they may be used as identifiers
        /// in mathemtical expressions.
        /// </summary>
        /// <param name="c">The UNICODE character.</param>
        /// <returns>True if the given character can be an identifier.</returns>
        public static bool isIdentifier(int c)
        {
            if (isDigit(c)) return false;
            if (0x40 < c && c < 0x5b) return true; // ASCII UPPERCASE LETTERS
            if (0x60 < c && c < 0x7b) return true; // ASCII LOWERCASE LETTERS
            if (0xc0 <=c && c <=0x2b8 && c != 0xd7 && c != 0xf7) return true;  // accepted letters from Latin-1 and the extended, but discarding ×(0xd7)  and ÷(0xf7)
            if (0x363 <= c && c <= 0x5f1) return true; // letters from In combining Diacritical Marks and other languages
            if (0x610 <= c && c <= 0x1ffc) return true; // letters from In combining Diacritical Marks and other languages
            switch (c)
            {
                case 0x2102: // ℂ
                case 0x210d: // ℍ
                case 0x2115: // ℕ
                case 0x2119: // ℙ
                case 0x211a: // ℚ
                case 0x211d: // ℝ
                case 0x2124: // ℤ
                    return true;
            }
            if (isChinese(c)) return true;
            return false;
        }

        /// <summary>
        /// Returns true if the UNICODE character <code>c</code> is a characteristic large operator like: <code>&#x2211;, &#x22cf;</code>.
        /// </summary>
        /// <param name="c">The UNICODE character.</param>
        /// <returns>True if c can be used as a large operator.</returns>
        public static bool isLarge(int c)
        {
            return binarySearch(largeOps,c);
        }

        /// <summary>
        /// Returns true if the UNICODE character <code>c</code> is a characteristic very large operator like: <code>&#x222e;</code>.
        /// </summary>
        /// <param name="c">The UNICODE character.</param>
        /// <returns>True if c can be used as a very large operator.</returns>
        public static bool isVeryLarge(int c)
        {
            return binarySearch(veryLargeOps,c);
        }

        /// <summary>
        /// Returns true if the UNICODE character <code>c</code> is a characteristic binary operator like:
        /// <code>&#x2212;, &#x22cf;</code>.
        /// </summary>
        /// <param name="c">c The UNICODE character.</param>
        /// <returns>True if c is characteristic binary operator.</returns>
        public static bool isBinaryOp(int c)
        {
            return binarySearch(binaryOps, c);
        }

        /// <summary>
        /// Returns true if the UNICODE character <code>c</code> is a characteristic relation like: <code>&#x2212;, &#x22cf;, &#x003d;, ~</code>.
        /// </summary>
        /// <param name="c">c The UNICODE character.</param>
        /// <returns>True if c is characteristic relation.</returns>
        public static bool isRelation(int c)
        {
            return binarySearch(relations, c);
        }

        /// <summary>
        /// Performs a binary search of character <code>c</code> in v. v must be ordered.
        /// </summary>
        /// <param name="v">v The vector of reference.</param>
        /// <param name="c">c The character to search.</param>
        /// <returns>True if c is is in v.</returns>
        private static bool binarySearch(int[] v, int c)
        {
            int a=0, b=v.Length-1;
            do
            {
                int i = (a+b)/2;
                int j = v[i];
                if (c == j) return true;
                if (c < j)b=i-1; else a=i+1;
            }
            while (a<=b);
            return false;
        }

        /// <summary>
        /// Returns true if the UNICODE character <code>c</code> is either a letter or a character that
        /// can be used as a letter in mathemtical expressions.
        /// </summary>
        /// <param name="c">c The UNICODE character.</param>
        /// <returns>True if c is letter.</returns>
        public static bool isLetter(int c)
        {
            return isIdentifier(c);
        }

        /// <summary>
        /// Returns true if the UNICODE character <code>c</code> is a lower-cased letter and let the lower case letter responsability
        /// to know if the character is a letter or not.
        /// </summary>
        /// <param name="c">c The UNICODE character.</param>
        /// <returns>Returns true if c is lower cased letter</returns>
        public static bool isLowerCase(int c)
        {
            return
                (0x61 <= c && c <= 0x7a) || // a-z
                (0xe0 <= c && c <= 0xff) || // VI-YI
                (0x24f <= c && c <= 0x293) || // Latin
                (0x295 <= c && c <= 0x2af) ||
                (0x3ac <= c && c <= 0x3ce);
        }

        /// <summary>
        /// Returns true if the UNICODE character <code>c</code> is inside a word like: &#x4E00; &#x20AC; etc, and let the word responsability
        /// to know if the character is a word or not.
        /// </summary>
        /// <param name="c">c The UNICODE character.</param>
        /// <returns>Returns true if c is word.</returns>
        public static bool isWord(int c)
        {
            if (isDevengari(c) || isChinese(c) || isHebrew(c)) return true;
            return false;
        }

        public static bool isArabian(int c)
        {
            if (0x0600 <= c && c <= 0x06ff) return true;
            return false;
        }

        public static bool isHebrew(int c)
        {
            if (0x0590 <= c && c <= 0x05ff) return true;
            return false;
        }

        public static bool isChinese(int c)
        {
            if (0x3400 <= c && c <= 0x9FFF) return true;
            return false;
        }

        public static bool isDevengari(int c)
        {
            if (0x0900 <= c && c < 0x097F) return true;
            return false;
        }

        public static bool isRTL(int c)
        {
            if (isHebrew(c) || isArabian(c)) return true;
            return false;
        }
	}
}
