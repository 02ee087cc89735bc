/*
 * Lets string tokens that match a grammar terminal also act as variables unless they are listed as
 * reserved. When the base chooser returns only the token's own terminal, a non-reserved word gets
 * that terminal paired with the variable category. Reserved words and all other results pass
 * through unchanged.
 */
using System;
using com.belrabex.std;
namespace com.belrabex.chartparsing
{

	public class ReservedWordsCategoryChooser : CategoryChooser
	{
		private String[] reservedWords;
		
		public ReservedWordsCategoryChooser(Array<String> reservedWords)
		{
			this.reservedWords = new String[reservedWords.Length];
			reservedWords.copyInto(this.reservedWords);
		}
		
		public override int[] getCategories(Object t, Grammar g)
		{
			int[] cat = base.getCategories(t, g);
			if (cat != null && cat.Length == 1 && cat[0] == g.getTerminalByValue(t) && t is String)
			{
				for (int i = 0; i < this.reservedWords.Length; i++)
				{
					if (this.reservedWords[i].Equals(t))
					{
						return cat;
					}
				}
				return pairCategory(cat[0], variable);
			}
			return cat;
		}
	}
}
