/*
 * Strips one leading backslash from each singleton terminal value of a grammar, in place, so
 * \alpha becomes alpha.
 */
using System;
namespace com.belrabex.chartparsing
{

	public class LaTeXConverter
	{
		public static void convert(Grammar g)
		{
			Terminal[] terminals = g.terminal;
			for (int i = 0; i < terminals.Length; i++)
			{
				if (terminals[i].isSingleton())
				{
					string n = (string) terminals[i].value;
					terminals[i].value = trim0(n);
				}
			}
		}
		
		public static String trim0(String name)
		{
			if (name.StartsWith("\\"))
			{
				return name.Substring(1);
			}
			return name;
		}
	}
}
