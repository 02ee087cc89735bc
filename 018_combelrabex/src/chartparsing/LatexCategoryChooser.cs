/*
 * Picks grammar categories for a LaTeX token from its text. Integers (as judged by isInteger),
 * all-letter words and single allowed characters map to the integer, variable and symbol
 * categories. Each of these is paired with the token's own terminal when the grammar has one.
 * Anything else gets its terminal alone, or the variable category when the grammar has no terminal
 * for it.
 */
using System;
using com.belrabex.std;

namespace com.belrabex.chartparsing
{
	public class LatexCategoryChooser : CategoryChooser
	{
		public int symbol;

		public override int[] getCategories(object t, Grammar g)
		{
			// The "symbol" category index is looked up again whenever this chooser meets a grammar
			// object other than the one it holds, and this happens before init(g) runs.
			if (grammar == null || !Object.ReferenceEquals(this.grammar, g))
			{
				this.symbol = g.getCategoryByName("symbol");
			}
			init(g);

			int n = g.getTerminalByValue(t);
			if (t is String) 
			{
				String str = (String) t;
				if (isInteger(str))
				{
					return n >= 0? pairCategory(integer, n): singleCategory(integer);
				}
				else
				{
					if (isVariable(str))
					{
						return n >= 0? pairCategory(variable, n): singleCategory(variable);
					}
					else
					{
						if (isLatexSymbol(str))
						{
							return n >= 0? pairCategory(n, symbol): singleCategory(symbol);
						}
					}
				}
			}
			if (n >= 0) 
			{
				return singleCategory(n);
			}
			// Tokens with no terminal that match none of the three text classes, non-strings
			// included, default to the variable category instead of yielding null.
			return singleCategory(variable);
		}

		// isLatexSymbolCharacter es falso para los caracteres prohibidos
		private bool isLatexSymbolCharacter(char c)
		{
			char [] forbiddenChars = new char[]{'{','}', '#', '$', '%', '~', '_', '^', '\\', '&'};
			for (int i = 0; i < forbiddenChars.Length; i ++)
			{
				if (c == forbiddenChars[i])
					return false;
			}
			return true;
		}

		/// <summary>
		/// True only when every character is a letter, so "xy" passes and "x2" does not.
		/// </summary>
		private bool isVariable(String str)
		{
			if (!Character.isLetter(str[0]))
				return false;
			for (int i = 1; i < str.Length; i++)
			{
				if (!Character.isLetter(str[i]))
					return false;
			}
			return true;
		}

		private bool isLatexSymbol(String str)
		{
			return (str.Length == 1 && isLatexSymbolCharacter(str[0]));
		}
	}

}
