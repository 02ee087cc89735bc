namespace com.belrabex.tokens
{
	using com.belrabex.std;
	
	public class LaTeXTokens : Tokens
	{
		
		/// <summary>Parser mode parses mathematical expressions. </summary>
		private const int MATH_MODE = 0;
		
		/// <summary>Parser recognizes only text tokens. </summary>
		private const int TEXT_MODE = 1;
		
		/// <summary>Parser mode. Variable for mode control.</summary>
		private int mode = MATH_MODE;
		
		/// <summary>Variable for counting the occurrences of '{' and '}' in a text token. </summary>
		private int group = 0;
		
		/// <summary>Token vector. </summary>
		private Array<object> tokens = new Array<object>();
		
		/// <summary>Map with token positions</summary>
		private PositionsMap pm = new PositionsMap();
		
		/// <summary>Constructor from string. </summary>
		public LaTeXTokens(string str)
		{
			parse(str);
		}
		
		public void next()
		{
			if (i < n)
			{
                c = str[i];
				i++;
			}
			else
				c = - 1;
		}
		
		public void push(int i0, string str)
		{
			// The end index is i - 1 because c has already been read past. At end of input it is
			// clamped to n.
			int i1 = i - 1;
			if (i == n)
				i1 = n;
			pushToken(i0 - 1, i1, str);
		}
		
		public void pushToken(long i0, long i1, string str)
		{
			int lenv = this.tokens.Length;
			this.pm.add(lenv, lenv + 1, i0, i1);
			this.tokens.push(str);
		}
		
		public bool isValid(int c)
		{
			return c >= 0;
		}
		
		private bool first = false;
		private bool eof = false;
        int i = 0; // input position 
        int i0 = 0; // start of current token
        int i1 = 0; // end of current token 
        int n = 0; // length of the input 
        int c = 0; // read character 
        private string str;
		
		private void parse(string str)
		{
            this.str = str;
			this.n = str.Length;
			this.i = 0;
			this.i0 = 0;
			this.i1 = 0;
			this.first = true;
            int j = this.i;
            string token = this.nextTokenImpl();
            while (token != null)
            {
                // Each token is stored with its [i0, i1) character range. The range is set by the
                // read method that produced the token.
                this.pushToken(this.i0, this.i1, token);
                j = this.i;
				token = this.nextTokenImpl();
            }
		}
		
		///<summary>Returns next token. </summary>
		public string nextTokenImpl()
		{
			if ((first))
			{
				//read the first token
				next();
				first = false;
			}
			
			
			if (!(isValid(c)))
				return null;
			else
			{
				string tk;
				if (mode == TEXT_MODE)
				{
					tk = readTextToken();
					if (tk != null)
					{
						// In text mode the depth of braces is counted. Math mode comes back once
						// the depth is zero again, for example after the closing "}" of
						// \text{...}.
						if (tk.Equals("{"))
							group++;
						if (tk.Equals("}"))
							group--;
						
						if (group == 0)
						{
							mode = MATH_MODE;
						}
					}
				}
				else
				{
					tk = readMathToken();
					if (tk != null)
					{
						// \text..., \begin and \end switch to text mode so their brace arguments
						// are read as words. Blanks right after the command are skipped.
						if (tk.StartsWith("\\text") || tk.Equals("\\begin") || tk.Equals("\\end"))
						{
							mode = TEXT_MODE;
							ignoreBlanks();
						}
					}
				}
				
				return tk;
			}
		}
		
		///<summary>Read the next mathematical token.
		///A mathematical token can be a command (like \sin or \sqrt) or a character
		///that can be both a letter or a number. </summary>
		private string readMathToken()
		{
			
			ignoreBlanks();
			if (!(isValid(c)))
				return null;
			if (c == '\\')
			{
				//Is a command.
				return readCommand();
			}
			else
			{
				// i is already one past c, so c itself is at i - 1.
				i0 = (i - 1);
				i1 = i;
				string sb = "" + ((char) c);
				next();
				return sb;
			}
		}
		
		///<summary>Reads a command.
		///Once the method is called, c is the '\' character. </summary>
		private string readCommand()
		{
			
			StringBuf sb = new StringBuf();
			
			sb.addChar(c);
			next();
			
			// A trailing backslash gives no token and ends tokenizing.
			if (!(isValid(c)))
				return null; // '\' found at the end of the expression.
			
			if (isCommandCharacter(c))
			{
				i0 = (i - 2);
				i1 = i;
				sb.addChar(c);
				next();
				// A command name is the longest run of ASCII letters; "\sin2" gives "\sin" and
				// then "2".
				while ((isValid(c)) && (isCommandCharacter(c)))
				{
					sb.addChar(c);
					i1 = i;
					next();
				}
			}
			else if (isBlank(c))
			{
				// Is spacing (    \ ;    ). No break tokens.
				i0 = (i - 2);
				i1 = i;
				next();
			}
			else
			{
				//For instance "\+"
				i0 = (i - 2);
				i1 = i;
				sb.addChar(c);
				next();
			}
			return sb.ToString();
		}
		
		///<summary>Parses a character extracting one character only if the character is
		///a command, a letter or a number. </summary>
		private string readTextToken()
		{
			
			if (!(isValid(c)))
				return null;
			
			string token = null;
			if (c == '\\')
				token = readCommand();
			else if (isCommandCharacter(c))
			{
				StringBuf token0 = new StringBuf();
				i0 = (i - 1);
				i1 = i;
				while ((isValid(c)) && (isCommandCharacter(c)))
				{
					token0.addChar(c);
					next();
					i1 = i;
				}
				token = token0.ToString();
			}
			else if (isBlank(c))
			{
				i0 = (i - 1);
				i1 = i;
				while ((isValid(c)) && (isBlank(c)))
				{
					next();
					i1 = i;
				}
				token = " ";
			}
			else
			{
				i0 = (i - 1);
				i1 = i;
				token = "" + ((char) c);
				next();
			}
			return token;
		}
		
		public void ignoreBlanks()
		{
            if (!isValid(c))
                return;
            bool end;
            do
            {
                end = true;
                // A "#" starts a comment that runs to the end of the line. Like whitespace, it is
                // skipped between math tokens.
                if (c == ' ' || c == '\n' || c == '\r' || c == '\t')
                {
                    end = false;
                    next();
                }
                else if (c == '#')
                {
                    next();
                    while (isValid(c) && c != '\n' && c != '\r')
                    {
                        next();
                    }
                    end = false;
                }
            } while (!end);
		}
		
		public Array<object> getVector()
		{
			return this.tokens;
		}
		
		public Tokens getParent()
		{
			return null;
		}
		
		public long[] getParentPositions(long a, long b)
		{
			if (this.tokens.Length > 0)
				return pm.getOutter(a, b);
			// With no tokens the answer is [0, 0], because an empty map has nothing to look up.
			return new long[2];
		}
		
		public string toStringPosition(long a, long b)
		{
			return null;
		}
		
		public static bool isBlank(int c)
		{
            // 65279 (U+FEFF, the byte order mark) is also treated as blank.
            return c == ' ' || c == '\n' || c == '\r' || c == '\t' || c == 65279;
		}
		
		private bool isCommandCharacter(int n)
		{
            char c = (char)n;
            return ('a' <= c && c <= 'z') || ('A' <= c && c <= 'Z');
		}
	}
}
