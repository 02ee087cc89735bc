/*
 * Orders two competing edges by their rules' "priority" properties, read as integers with 0 when
 * absent, so e0 from a rule with priority "3" beats e1 with none and yields GREATER. Ties go to
 * DeepPriorityAmbiguitiesHandler, and if that cannot decide, to associativity. Both rules must
 * share the same left_associative and right_associative flags, exactly one flag must be set, and
 * then the end0 values of the two edges decide. Every other case returns UNKNOWN so the parser's
 * next handler can try.
 */
using System;
using Hash = com.belrabex.std.Hash;
using StdBoolean = com.belrabex.std.StdBoolean;
using Std = com.belrabex.std.Std;
using StringBuffer = com.belrabex.std.StringBuf;
namespace com.belrabex.chartparsing
{
	/// <summary> Priority disambiguation handler
	/// 
	/// </summary>
	public class PriorityAmbiguitiesHandler:AmbiguitiesHandler
	{
		public int disambiguate(Edge e0, Edge e1, TopDownParser tdp)
		{
			Grammar grammar = tdp.getGrammar();
			Rule r0 = grammar.rules[e0.rule];
			Rule r1 = grammar.rules[e1.rule];
			Object p0 = r0.getProperty("priority");
			Object p1 = r1.getProperty("priority");
			if (p0 == null)
				p0 = "0";
			if (p1 == null)
				p1 = "0";
			int prio0 = Std.parseInt((string) p0);
			int prio1 = Std.parseInt((string) p1);
			int ret = prio0 - prio1;
			if (ret < 0)
				return Constants.LOWER;
			else if (ret > 0)
				return Constants.GREATER;
			else
			{
				DeepPriorityAmbiguitiesHandler dpa = new DeepPriorityAmbiguitiesHandler();
				int deepCompare = dpa.disambiguate(e0, e1, tdp);
				if (deepCompare != Constants.UNKNOWN)
					return deepCompare;
				else
				{
					Boolean left_associative, right_associative;
					Boolean having_assoc = false;
					left_associative = false; right_associative = false;
					ret = e0.end0 - e1.end0;
					left_associative = PriorityAmbiguitiesHandler.getBooleanAttribute(r0, "left_associative");
					if (PriorityAmbiguitiesHandler.getBooleanAttribute(r1, "left_associative") != left_associative)
						return Constants.UNKNOWN;
					right_associative = PriorityAmbiguitiesHandler.getBooleanAttribute(r0, "right_associative");
					if (PriorityAmbiguitiesHandler.getBooleanAttribute(r1, "right_associative") != right_associative)
						return Constants.UNKNOWN;
					// With left associativity the edge with the larger end0 wins: e0.end0 = 4
					// against e1.end0 = 2 gives ret = 2 and GREATER. Right associativity reverses
					// this, and equal ends stay UNKNOWN.
					if (left_associative ^ right_associative)
					{
						if (ret < 0)
						{
							return left_associative?Constants.LOWER:Constants.GREATER;
						}
						else if (ret > 0)
						{
							return left_associative?Constants.GREATER:Constants.LOWER;
						}
					}
					return Constants.UNKNOWN;
				}
			}
		}
		
		/// <summary>
		/// A missing property counts as false.
		/// </summary>
		static Boolean getBooleanAttribute(Rule r, String name)
		{
			Object o = r.getProperty(name);
			if (o != null)
			{
				return StdBoolean.valueOf((string) o).booleanValue();
			}
			return false;
		}
	}
}
