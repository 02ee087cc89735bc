namespace com.belrabex.chartparsing
{
    /**
	 * Filter rules. 
	 * Ex: Rules N -> A B and rule N->C, we can filter rule one to start only C parsing.
	 */
    public interface RuleFilterHandler
	{
		/**
		 * Filter a rule
		 * @param r Rule to filter
		 * @param tdp Parser
		 */
		int filter(Rule r, TopDownParser tdp);
	}

}
