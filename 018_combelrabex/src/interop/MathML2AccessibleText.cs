// MathML to spoken-style English text and back; every structure opens and closes with its own words so the text parses back.
using System;
using com.belrabex.std;
using com.belrabex.util.xml;

namespace com.belrabex.interop
{
	/// <summary>
	/// Both directions use the WORDS table. Parsing keeps its state in words and pos, so an
	/// instance runs one conversion at a time.
	/// </summary>
	public class MathML2AccessibleText
	{
		/// <summary>Content, MathML element, words.</summary>
		private static string[] WORDS = {
			"+", "mo", "plus", "-", "mo", "minus", "\u2212", "mo", "minus", "=", "mo", "equals", "\u00d7", "mo", "times",
			"\u00b7", "mo", "dot", "\u00f7", "mo", "divided by", "/", "mo", "slash", "<", "mo", "is less than",
			">", "mo", "is greater than", "\u2264", "mo", "is less than or equal to", "\u2265", "mo", "is greater than or equal to",
			"\u2260", "mo", "is not equal to", "\u00b1", "mo", "plus or minus", "(", "mo", "open parenthesis",
			")", "mo", "close parenthesis", "[", "mo", "open bracket", "]", "mo", "close bracket", ",", "mo", "comma",
			"\u2192", "mo", "tends to", "\u2211", "mo", "sum", "\u220f", "mo", "product", "\u222b", "mo", "integral",
			"lim", "mo", "limit", "\u221e", "mi", "infinity", "\u03b1", "mi", "alpha", "\u03b2", "mi", "beta",
			"\u03b3", "mi", "gamma", "\u03b4", "mi", "delta", "\u03b8", "mi", "theta", "\u03bb", "mi", "lambda",
			"\u03bc", "mi", "mu", "\u03c0", "mi", "pi", "\u03c3", "mi", "sigma", "\u03c6", "mi", "phi", "\u03c9", "mi", "omega"
		};

		/// <summary>Words that open, separate and close structures.</summary>
		private static string[] STRUCTURE = {
			"fraction", "over", "end fraction", "square root of", "root of index", "of", "end root",
			"sub", "end sub", "to the power of", "end power", "from", "to", "up to", "end limits"
		};

		/// <summary>
		/// Words after grouping multi-word phrases into one entry, with pos as the read position
		/// within them.
		/// </summary>
		private Array<string> words;
		private int pos;

		public MathML2AccessibleText()
		{
		}

		/// <summary>Reads the MathML as English words; lang is accepted, English is the only vocabulary.</summary>
		public string mathML2AccessibleText(string mathml, string lang)
		{
			// Only the first element of the parsed document is read.
			return text(WXmlUtils.parseXML(WXmlUtils.filterMathMLEntities(mathml)).firstElement()).Trim();
		}

		private string text(Xml e)
		{
			string name = e.nodeName;
			Array<Xml> c = WXmlUtils.getElements(e);
			// Token content is matched against every third entry of WORDS. Example: an mo holding
			// U+00D7 becomes "times". Content with no match, such as "x", is returned as it is.
			if (name.Equals("mi") || name.Equals("mn") || name.Equals("mo") || name.Equals("mtext"))
			{
				string t = WXmlUtils.htmlUnescape(WXmlUtils.getElementContent(e)).Trim();
				for (int i = 0; i < WORDS.Length; i += 3)
					if (WORDS[i].Equals(t)) return WORDS[i + 2];
				return t;
			}
			if (name.Equals("mfrac")) return "fraction " + text(c[0]) + " over " + text(c[1]) + " end fraction";
			// msqrt may hold several children, so all of them are read as one row.
			if (name.Equals("msqrt")) return "square root of " + row(c) + " end root";
			// The index is child 1 and is read before the base, child 0. Example: a cube root of x
			// reads "root of index 3 of x end root".
			if (name.Equals("mroot")) return "root of index " + text(c[1]) + " of " + text(c[0]) + " end root";
			if (name.Equals("msub")) return text(c[0]) + " sub " + text(c[1]) + " end sub";
			if (name.Equals("msup")) return text(c[0]) + " to the power of " + text(c[1]) + " end power";
			if (name.Equals("msubsup")) return text(c[0]) + " sub " + text(c[1]) + " end sub to the power of " + text(c[2]) + " end power";
			if (name.Equals("munder")) return text(c[0]) + " from " + text(c[1]) + " end limits";
			if (name.Equals("mover")) return text(c[0]) + " up to " + text(c[1]) + " end limits";
			if (name.Equals("munderover")) return text(c[0]) + " from " + text(c[1]) + " to " + text(c[2]) + " end limits";
			// Only the first child is read, so annotations are not spoken.
			if (name.Equals("semantics")) return text(c[0]);
			// Any other element, including math and mrow, reads its children joined by single
			// blanks.
			return row(c);
		}

		private string row(Array<Xml> c)
		{
			string s = "";
			for (int i = 0; i < c.Length; i++) s += (i > 0 ? " " : "") + text(c[i]);
			return s;
		}

		/// <summary>Parses text written by mathML2AccessibleText back into MathML.</summary>
		public string accessibleText2mathML(string accessible, string lang)
		{
			words = new Array<string>();
			// Blank entries are dropped, so runs of whitespace count as one separator.
			string[] w = accessible.Trim().Split(new char[] { ' ', '\t', '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries);
			for (int i = 0; i < w.Length; )
			{
				string phrase = w[i];
				int used = 1;
				// The longest known phrase starting here is taken as one word.
				for (int n = 2; n <= 6 && i + n <= w.Length; n++)
				{
					// n grows, so a longer match replaces a shorter one. Example: "is less than or
					// equal to" (6 words) wins over "is less than".
					string p = string.Join(" ", w, i, n);
					if (isPhrase(p)) { phrase = p; used = n; }
				}
				words.push(phrase);
				i += used;
			}
			pos = 0;
			string res = seq();
			// Words left unread, such as a stray "end root" at the top level, end the parse with
			// an error.
			if (pos < words.Length) throw new Exception("Unexpected \"" + words[pos] + "\".");
			return "<math xmlns=\"http://www.w3.org/1998/Math/MathML\">" + res + "</math>";
		}

		private static bool isPhrase(string p)
		{
			// Only the word column of WORDS (index 2, 5, 8, …) is checked, then the structure
			// words.
			for (int i = 2; i < WORDS.Length; i += 3) if (WORDS[i].Equals(p)) return true;
			return System.Array.IndexOf(STRUCTURE, p) >= 0;
		}

		private string peek() { return pos < words.Length ? words[pos] : null; }

		private void expect(string w)
		{
			if (!w.Equals(peek())) throw new Exception("Expected \"" + w + "\" at \"" + (peek() ?? "the end") + "\".");
			pos++;
		}

		/// <summary>Items up to a closing word (not taken) or the end, as one mrow when more than one.</summary>
		private string seq()
		{
			StringBuf b = new StringBuf();
			int n = 0;
			// Closing words are left for the caller, which takes them with expect.
			while (peek() != null && !isCloser(peek()))
			{
				b.add(item());
				n++;
			}
			// One item is returned bare. None gives an empty mrow.
			return n == 1 ? b.ToString() : "<mrow>" + b + "</mrow>";
		}

		private static bool isCloser(string w)
		{
			// "to" ends the lower limit of "from … to …". "to the power of" and "up to" are
			// already single grouped words, so they never equal "to".
			return w.StartsWith("end ") || w.Equals("over") || w.Equals("of") || w.Equals("to");
		}

		private string item()
		{
			string w = words[pos++];
			string b;
			if (w.Equals("fraction"))
			{
				// Example: "fraction 1 over 2 end fraction" gives
				// <mfrac><mn>1</mn><mn>2</mn></mfrac>.
				string num = seq(); expect("over");
				string den = seq(); expect("end fraction");
				b = "<mfrac>" + num + den + "</mfrac>";
			}
			else if (w.Equals("square root of")) { b = "<msqrt>" + seq() + "</msqrt>"; expect("end root"); }
			else if (w.Equals("root of index"))
			{
				string index = seq(); expect("of");
				// The text gives the index first, but MathML mroot wants the base first, so the
				// base is emitted ahead of the index.
				b = "<mroot>" + seq() + index + "</mroot>"; expect("end root");
			}
			else b = token(w);
			string sub = null, sup = null, under = null, over = null;
			while (true)
			{
				// Scripts may follow in any order and may repeat. A later one of the same kind
				// replaces the earlier one.
				if ("sub".Equals(peek())) { pos++; sub = seq(); expect("end sub"); }
				else if ("to the power of".Equals(peek())) { pos++; sup = seq(); expect("end power"); }
				else if ("from".Equals(peek()))
				{
					pos++; under = seq();
					// The upper limit after "from" is optional.
					if ("to".Equals(peek())) { pos++; over = seq(); }
					expect("end limits");
				}
				else if ("up to".Equals(peek())) { pos++; over = seq(); expect("end limits"); }
				else break;
			}
			// Sub and sup forms are checked before under and over, so when both kinds were read,
			// the sub/sup element is returned.
			if (sub != null && sup != null) return "<msubsup>" + b + sub + sup + "</msubsup>";
			if (sub != null) return "<msub>" + b + sub + "</msub>";
			if (sup != null) return "<msup>" + b + sup + "</msup>";
			if (under != null && over != null) return "<munderover>" + b + under + over + "</munderover>";
			if (under != null) return "<munder>" + b + under + "</munder>";
			if (over != null) return "<mover>" + b + over + "</mover>";
			return b;
		}

		private static string token(string w)
		{
			// The first match wins. "minus" gives "-" because "-" comes before U+2212 in the
			// table.
			for (int i = 2; i < WORDS.Length; i += 3)
				if (WORDS[i].Equals(w)) return "<" + WORDS[i - 1] + ">" + WORDS[i - 2].Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;") + "</" + WORDS[i - 1] + ">";
			// w is never empty, because the split drops empty entries. A leading digit makes an
			// mn; anything else becomes an mi.
			if (Char.IsDigit(w[0])) return "<mn>" + w + "</mn>";
			return "<mi>" + w.Replace("&", "&amp;").Replace("<", "&lt;") + "</mi>";
		}
	}
}
