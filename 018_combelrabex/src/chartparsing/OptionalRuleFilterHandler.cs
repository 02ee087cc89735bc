/*
 * Rule filter that decides only optional rules. An optional rule is accepted when it carries any
 * property named in accept, and ignored otherwise, including when accept is null. Non-optional
 * rules get UNKNOWN, so TopDownParser.filter asks the next handler and keeps the rule if none
 * decides.
 */
using System;
namespace com.belrabex.chartparsing
{

	/// <summary> Generic optional rule filter handler</summary>
	public class OptionalRuleFilterHandler:RuleFilterHandler
	{
		public string[] accept;
		
		public OptionalRuleFilterHandler(String[] accept)
		{
			this.accept = accept;
		}
		
		public int filter(Rule r, TopDownParser tdp)
		{
			if (r.isOptional)
			{
				if (accept != null)
				{
					for (int i = 0; i < accept.Length; i++)
					{
						Object property = r.getProperty(accept[i]);
						if (property != null)
							return Constants.ACCEPT;
					}
				}
				return Constants.IGNORE;
			}
			return Constants.UNKNOWN;
		}
	}
}
