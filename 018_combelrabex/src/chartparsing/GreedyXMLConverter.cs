/*
 * Rewrites the grammar's singleton string terminals in place so they can be matched against XML
 * tokens. Each value is trimmed with XMLConverter.trim0 and then classified. An opening tag, the
 * start of a tag that still has attributes, a closing tag, a lone quote or a lone '>' becomes an
 * XMLToken of the matching kind. Any other text is passed through the MathML entity filter and
 * HTML unescaping and kept as plain text.
 */
using System;
using com.belrabex.util.xml;
using com.belrabex.tokens;
using com.belrabex.std;

namespace com.belrabex.chartparsing
{
	public class GreedyXMLConverter
	{
		public static void convert(Grammar g)
		{
			Terminal[] terminals = g.terminal;
			for (int i = 0; i < terminals.Length; i++)
			{
				if (terminals[i].isSingleton() && terminals[i].value is string)
				{
					string str = (string) terminals[i].value;
					str = XMLConverter.trim0(str);
					if (GreedyXMLConverter.e1.match(str))
					{
						// For "<row>" (length 5) this takes 3 characters from index 1, giving
						// "row".
						string trimmed = str.Substring(1, str.Length - 2);
						terminals[i].value = new XMLToken(trimmed, XMLToken.BEGIN_ELEMENT);
					}
					else
						if (GreedyXMLConverter.e2.match(str))
						{
							// Only the leading '<' is dropped, because a tag that is still open
							// for attributes has no closing '>'.
							string trimmed = str.Substring(1);
							terminals[i].value = new XMLToken(trimmed, XMLToken.BEGIN_TAG_ELEMENT);
						}
						else
							if (GreedyXMLConverter.e3.match(str))
							{
								// For "</row>" (length 6) this takes 3 characters from index 2,
								// giving "row".
								string trimmed = str.Substring(2, str.Length - 3);
								terminals[i].value = new XMLToken(trimmed, XMLToken.END_ELEMENT);
							}
							else
								if (str.Equals("\""))
								{
									terminals[i].value = new XMLToken(str, XMLToken.QUOTE);
								}
								else
									if (str.Equals(">"))
									{
										terminals[i].value = new XMLToken(str, XMLToken.END_TAG_ELEMENT);
									}
									else
									{
										str = WXmlUtils.filterMathMLEntities(str);
										terminals[i].value = WXmlUtils.htmlUnescape(str);
									}
				}
			}
		}
		public static EReg e1 = new EReg("^<[\\w-_]+>$");	// <tag>
		public static EReg e2 = new EReg("^<[\\w-_]+$");	// <tag
		public static EReg e3 = new EReg("^</[\\w-_]+>$");	// </tag>
	}
}
