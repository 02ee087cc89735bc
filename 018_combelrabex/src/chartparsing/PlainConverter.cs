/*
 * Prepares a grammar for plain tokens by rewriting values in place. When terminals is set,
 * singleton terminals lose one leading backslash. When transformation is set, each rule's
 * transformation array has "$n" strings turned into TreeToken(n), and leading backslashes are then
 * removed.
 */
using System;
using com.belrabex.std;
namespace com.belrabex.chartparsing
{
	public class PlainConverter
	{
		public static void convert(Grammar g, Boolean terminals, Boolean transformation)
		{
			if (terminals)
			{
				Terminal[] terminalArray = g.terminal;
				for (int i = 0; i < terminalArray.Length; i++)
				{
					if (terminalArray[i].isSingleton())
					{
						terminalArray[i].value = PlainConverter.transform0(terminalArray[i].value);
					}
				}
			}
			if (transformation)
			{
				Rule[] rules = g.rules;
				for (int i = 0; i < rules.Length; i++)
				{
					Object[] trans = (Object[]) rules[i].getProperty("transformation");
					if (trans != null)
					{
						for (int j = 0; j < trans.Length; j++)
						{
							// transform runs first, so an escaped \$1 ends up as the literal
							// string "$1" instead of a TreeToken.
							trans[j] = PlainConverter.transform(trans[j]);
							trans[j] = PlainConverter.transform0(trans[j]);
						}
					}
				}
			}
		}
		
		private static Object transform(Object obj)
		{
			if (obj is string)
			{
				string s = (string) obj;
				if (s.StartsWith("$"))
				{
					int i = Std.parseInt(s.Substring(1));
					return new TreeToken(i);
				}
			}
			return obj;
		}
		
		private static Object transform0(Object obj)
		{
			if (obj is string)
			{
				string s = (string) obj;
				if (s.StartsWith("\\"))
				{
					return s.Substring(1);
				}
			}
			return obj;
		}
	}
}
