// LaTeX to MathML (over LaTeXTokens) and MathML to LaTeX for the common constructs: scripts, fractions, roots, fences, symbols.
using System;
using com.belrabex.std;
using com.belrabex.tokens;
using com.belrabex.util.xml;

namespace com.belrabex.interop
{
	/// <summary>
	/// The LaTeX parser keeps its state in tokens and pos, so an instance runs one conversion at a
	/// time.
	/// </summary>
	public class MathML2Latex
	{
		/// <summary>LaTeX command, MathML element, content.</summary>
		private static string[] SYMBOLS = {
			"\\alpha", "mi", "\u03b1", "\\beta", "mi", "\u03b2", "\\gamma", "mi", "\u03b3", "\\delta", "mi", "\u03b4",
			"\\epsilon", "mi", "\u03b5", "\\theta", "mi", "\u03b8", "\\lambda", "mi", "\u03bb", "\\mu", "mi", "\u03bc",
			"\\pi", "mi", "\u03c0", "\\sigma", "mi", "\u03c3", "\\phi", "mi", "\u03c6", "\\omega", "mi", "\u03c9",
			"\\Delta", "mi", "\u0394", "\\Sigma", "mi", "\u03a3", "\\Omega", "mi", "\u03a9", "\\infty", "mi", "\u221e",
			"\\sin", "mi", "sin", "\\cos", "mi", "cos", "\\tan", "mi", "tan", "\\log", "mi", "log", "\\ln", "mi", "ln",
			"\\exp", "mi", "exp", "\\lim", "mo", "lim", "\\sum", "mo", "\u2211", "\\prod", "mo", "\u220f", "\\int", "mo", "\u222b",
			"\\pm", "mo", "\u00b1", "\\times", "mo", "\u00d7", "\\cdot", "mo", "\u00b7", "\\div", "mo", "\u00f7",
			"\\leq", "mo", "\u2264", "\\geq", "mo", "\u2265", "\\neq", "mo", "\u2260", "\\approx", "mo", "\u2248",
			"\\to", "mo", "\u2192", "\\{", "mo", "{", "\\}", "mo", "}"
		};

		private const string MATHML_NS = "http://www.w3.org/1998/Math/MathML";
		private Array<object> tokens;
		private int pos;

		public MathML2Latex()
		{
		}

		/// <summary>
		/// Parses the LaTeX into MathML. With keepLaTeX, LaTeX that cannot be converted is kept
		/// as a LaTeX annotation; otherwise it throws.
		/// </summary>
		public string latex2MathML(string latex, bool keepLaTeX)
		{
			string body;
			try
			{
				// Tokenizing runs inside the try, so tokenizer errors also take the keepLaTeX
				// path.
				tokens = new LaTeXTokens(latex).getVector();
				pos = 0;
				body = parseRow(null);
				if (pos < tokens.Length) throw new Exception("Unexpected \"" + tokens[pos] + "\".");
			}
			catch (Exception)
			{
				// Without keepLaTeX, the exception is rethrown with its original stack.
				if (!keepLaTeX) throw;
				// Example: "\foo" with keepLaTeX gives an empty mrow plus the escaped source as a
				// LaTeX annotation.
				body = "<semantics><mrow/><annotation encoding=\"LaTeX\">" + escape(latex) + "</annotation></semantics>";
			}
			return "<math xmlns=\"" + MATHML_NS + "\">" + body + "</math>";
		}

		private string next()
		{
			if (pos >= tokens.Length) throw new Exception("Unexpected end of LaTeX.");
			return (string)tokens[pos++];
		}

		private string peek()
		{
			return pos < tokens.Length ? (string)tokens[pos] : null;
		}

		/// <summary>Items up to the end token (or the end of the input when null), as one mrow when more than one.</summary>
		private string parseRow(string end)
		{
			StringBuf b = new StringBuf();
			int n = 0;
			// When end is null, the loop runs to the end of the input.
			while (peek() != null && !peek().Equals(end))
			{
				b.add(parseScripts());
				n++;
			}
			// Takes the end token. If the input ran out first, next throws. For example, "{a"
			// fails.
			if (end != null) next();
			// One item is returned bare. "{}" gives an empty mrow.
			return n == 1 ? b.ToString() : "<mrow>" + b + "</mrow>";
		}

		private string parseScripts()
		{
			// The test comes before parseAtom takes the token. \sum and \prod get munder/mover so
			// their limits sit below and above.
			bool largeop = "\\sum".Equals(peek()) || "\\prod".Equals(peek());
			string b = parseAtom();
			string sub = null, sup = null;
			while ("_".Equals(peek()) || "^".Equals(peek()))
			{
				// Each script is one atom, and a repeated script replaces the earlier one.
				// Example: "x_1_2" keeps 2.
				if (next().Equals("_")) sub = parseAtom(); else sup = parseAtom();
			}
			string[] tags = largeop ? new string[] { "munder", "mover", "munderover" } : new string[] { "msub", "msup", "msubsup" };
			if (sub != null && sup != null) return "<" + tags[2] + ">" + b + sub + sup + "</" + tags[2] + ">";
			if (sub != null) return "<" + tags[0] + ">" + b + sub + "</" + tags[0] + ">";
			if (sup != null) return "<" + tags[1] + ">" + b + sup + "</" + tags[1] + ">";
			return b;
		}

		private string parseAtom()
		{
			string t = next();
			if (t.Equals("{")) return parseRow("}");
			// Reads numerator then denominator, each as one atom, for example the two brace groups
			// of \frac{a}{b}.
			if (t.Equals("\\frac")) return "<mfrac>" + parseAtom() + parseAtom() + "</mfrac>";
			if (t.Equals("\\sqrt"))
			{
				if (!"[".Equals(peek())) return "<msqrt>" + parseAtom() + "</msqrt>";
				next();
				// The index is read first but emitted after the base, which is the mroot order.
				string index = parseRow("]");
				return "<mroot>" + parseAtom() + index + "</mroot>";
			}
			if (t.Equals("\\left"))
			{
				string open = next();
				string inner = parseRow("\\right");
				// parseRow has already taken \right, so next() reads the closing delimiter.
				return "<mrow>" + fence(open) + inner + fence(next()) + "</mrow>";
			}
			if (t.Equals("\\text"))
			{
				if (!next().Equals("{")) throw new Exception("\\text needs braces.");
				StringBuf s = new StringBuf();
				// Tokens are collected up to the closing brace. Nested braces are not counted.
				for (string w = next(); !w.Equals("}"); w = next()) s.add(w);
				return "<mtext>" + escape(s.ToString()) + "</mtext>";
			}
			if (Char.IsDigit(t[0]))
			{
				// A "." joins the number only when a digit token follows it, so "2." leaves the
				// dot to become an mo.
				while (peek() != null && (Char.IsDigit(peek()[0]) || (peek().Equals(".") && pos + 1 < tokens.Length && Char.IsDigit(((string)tokens[pos + 1])[0]))))
					t += next();
				return "<mn>" + t + "</mn>";
			}
			if (Char.IsLetter(t[0])) return "<mi>" + t + "</mi>";
			for (int i = 0; i < SYMBOLS.Length; i += 3)
				if (SYMBOLS[i].Equals(t)) return "<" + SYMBOLS[i + 1] + ">" + escape(SYMBOLS[i + 2]) + "</" + SYMBOLS[i + 1] + ">";
			if (t.Length == 1 && "+-=<>()[]|,;:!/*'.".IndexOf(t) >= 0) return "<mo>" + escape(t) + "</mo>";
			// Anything else throws, which leads to the annotation form when keepLaTeX is set.
			throw new Exception("No MathML for LaTeX \"" + t + "\".");
		}

		private string fence(string t)
		{
			// "." is the invisible fence of \left. and \right., so it draws nothing.
			if (t.Equals(".")) return "";
			// The backslash is dropped. Example: "\{" becomes an mo holding "{".
			return "<mo>" + escape(t.StartsWith("\\") ? t.Substring(1) : t) + "</mo>";
		}

		private static string escape(string s)
		{
			// "&" is replaced first so the entities added after it are not escaped again.
			return s.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;");
		}

		/// <summary>
		/// Writes the MathML as LaTeX. With keepMathml, MathML holding an element without a LaTeX
		/// form is returned as it is; otherwise it throws.
		/// </summary>
		public string mathML2Latex(string mathml, bool keepMathml)
		{
			try
			{
				return toLatex(WXmlUtils.parseXML(WXmlUtils.filterMathMLEntities(mathml)).firstElement()).Trim();
			}
			catch (Exception)
			{
				// The input comes back unchanged.
				if (keepMathml) return mathml;
				throw;
			}
		}

		private string toLatex(Xml e)
		{
			string name = e.nodeName;
			Array<Xml> c = WXmlUtils.getElements(e);
			if (name.Equals("math") || name.Equals("mrow") || name.Equals("mstyle"))
			{
				string s = "";
				// Children are appended through join, so command names do not run into letters.
				for (int i = 0; i < c.Length; i++) s = join(s, toLatex(c[i]));
				return s;
			}
			if (name.Equals("semantics")) return toLatex(c[0]);
			if (name.Equals("mi") || name.Equals("mn") || name.Equals("mo"))
			{
				string t = WXmlUtils.htmlUnescape(WXmlUtils.getElementContent(e)).Trim();
				for (int i = 0; i < SYMBOLS.Length; i += 3)
					if (SYMBOLS[i + 2].Equals(t) && !SYMBOLS[i].Equals("\\{") && !SYMBOLS[i].Equals("\\}")) return SYMBOLS[i];
				if (t.Equals("{") || t.Equals("}")) return "\\" + t;
				if (t.Equals("\u2212")) return "-";
				return t;
			}
			if (name.Equals("mtext")) return "\\text{" + WXmlUtils.htmlUnescape(WXmlUtils.getElementContent(e)) + "}";
			if (name.Equals("mfrac")) return "\\frac" + group(c[0]) + group(c[1]);
			// msqrt may have several children, so they are wrapped in one mrow and written inside
			// one brace group.
			if (name.Equals("msqrt")) return "\\sqrt{" + toLatex(wrap(e)) + "}";
			if (name.Equals("mroot")) return "\\sqrt[" + toLatex(c[1]) + "]" + group(c[0]);
			// munder maps to "_" like msub, and mover maps to "^" like msup, so limits become
			// plain scripts.
			if (name.Equals("msub") || name.Equals("munder")) return base_(c[0]) + "_" + group(c[1]);
			if (name.Equals("msup") || name.Equals("mover")) return base_(c[0]) + "^" + group(c[1]);
			if (name.Equals("msubsup") || name.Equals("munderover")) return base_(c[0]) + "_" + group(c[1]) + "^" + group(c[2]);
			throw new Exception("No LaTeX for MathML element \"" + name + "\".");
		}

		/// <summary>Treats the children of e as one row.</summary>
		private static Xml wrap(Xml e)
		{
			Xml row = e.createElement("mrow");
			Array<Xml> c = WXmlUtils.getElements(e);
			for (int i = 0; i < c.Length; i++) row.addChild(c[i]);
			return row;
		}

		private string group(Xml e)
		{
			string s = toLatex(e);
			// One character stays bare. Longer text is braced. Example: "x" stays "x", and "10"
			// becomes "{10}".
			return s.Length == 1 ? s : "{" + s + "}";
		}

		private string base_(Xml e)
		{
			string s = toLatex(e);
			// && binds tighter than ||. A single character or a single command such as "\alpha"
			// stays bare; "\frac{a}{b}" or "ab" get braces.
			return s.Length == 1 || s.StartsWith("\\") && !s.Substring(1).Contains("\\") ? s : "{" + s + "}";
		}

		/// <summary>Appends t to s, with a blank when a command name would run into a letter.</summary>
		private static string join(string s, string t)
		{
			// The pattern matches when s ends in a backslash followed by letters. Example:
			// "\alpha" then "x" gives "\alpha x", not "\alphax".
			if (t.Length > 0 && Char.IsLetter(t[0]) && new EReg(".*\\\\[a-zA-Z]+$").match(s)) return s + " " + t;
			return s + t;
		}
	}
}
