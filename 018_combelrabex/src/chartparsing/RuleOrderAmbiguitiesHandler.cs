namespace com.belrabex.chartparsing
{
	/// <summary> Ambiguities handler that uses the rule's order. Give priority to the last rule</summary>
	public class RuleOrderAmbiguitiesHandler:AmbiguitiesHandler
	{
		/// <summary>
		/// Edges built from rules with lower indexes rank higher. Two edges from the same rule are
		/// left undecided.
		/// </summary>
		public int disambiguate(Edge e0, Edge e1, TopDownParser tdp)
		{
			int diff = e1.rule - e0.rule;
			if (diff < 0)
				return Constants.LOWER;
			else if (diff > 0)
				return Constants.GREATER;
			else
				return Constants.UNKNOWN;
		}
	}
}
