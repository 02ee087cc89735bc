// Plain tokenizer: words (letters, digits, '_', '$'), single brackets and runs of other symbols; base of GrammarTokens.
namespace com.belrabex.tokens
{
	using com.belrabex.std;

	public class PlainTokens : Tokens
	{
		protected const char END = '\uffff';
		private Array<object> tokens = new Array<object>();
		private PositionsMap pm = new PositionsMap();
		private string str;
		private int n;
		protected int i; // input position, one past c
		protected char c; // read character, END at the end of the input
		private int markI;
		private char markC;

		public PlainTokens()
		{
		}

		public PlainTokens(string str)
		{
			parse(str);
		}

		public void parse(string str)
		{
			this.str = str;
			n = str.Length;
			i = 0;
			nextChar();
			while (true)
			{
				while (isValid(c) && isBlank(c))
					nextChar();
				if (!isValid(c))
					break;
				if (!onParse())
				{
					int i0 = i;
					char c0 = c;
					nextChar();
					push(i0, "" + c0);
				}
			}
		}

		/// <summary>Reads one token at c and pushes it; false leaves c for a one-character token.</summary>
		public virtual bool onParse()
		{
			int i0 = i;
			StringBuf b = new StringBuf();
			if (isWordPart(c))
			{
				while (isValid(c) && isWordPart(c))
				{
					b.addChar(c);
					nextChar();
				}
			}
			else
			{
				if ("(){}[],;'\"".IndexOf(c) >= 0)
					return false;
				while (isValid(c) && !isBlank(c) && !isWordPart(c) && "(){}[],;'\"".IndexOf(c) < 0)
				{
					b.addChar(c);
					nextChar();
				}
			}
			push(i0, b.ToString());
			return true;
		}

		/// <summary>Letters, digits, '_' and '$', so "$2" is one token.</summary>
		private static bool isWordPart(char c)
		{
			return Std.isIdentifierPart(c) || c == '$';
		}

		public void nextChar()
		{
			if (i < n)
			{
				c = str[i];
				i++;
			}
			else
			{
				c = END;
				i = n + 1;
			}
		}

		public void mark()
		{
			markI = i;
			markC = c;
		}

		public void reset()
		{
			i = markI;
			c = markC;
		}

		public bool isValid(int c)
		{
			return c != END;
		}

		public static bool isBlank(int c)
		{
			return LaTeXTokens.isBlank(c);
		}

		/// <summary>i0 is the position one past the token's first character.</summary>
		public void push(int i0, string s)
		{
			pushToken(i0 - 1, System.Math.Min(i - 1, n), s);
		}

		public void pushToken(long i0, long i1, string s)
		{
			int lenv = tokens.Length;
			pm.add(lenv, lenv + 1, i0, i1);
			tokens.push(s);
		}

		public Array<object> getVector()
		{
			return tokens;
		}

		public Tokens getParent()
		{
			return null;
		}

		public long[] getParentPositions(long a, long b)
		{
			if (tokens.Length > 0)
				return pm.getOutter(a, b);
			return new long[2];
		}

		public string toStringPosition(long a, long b)
		{
			long[] p = getParentPositions(a, b);
			return str == null ? null : str.Substring((int)p[0], (int)(p[1] - p[0]));
		}

		/// <summary>Joins the token values, with a blank between them when spaced is true.</summary>
		public static string toString2(Array<object> v, bool spaced)
		{
			StringBuf b = new StringBuf();
			for (int k = 0; k < v.Length; k++)
			{
				if (spaced && k > 0)
					b.add(" ");
				b.add("" + v.get(k));
			}
			return b.ToString();
		}
	}
}
