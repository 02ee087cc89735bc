namespace com.belrabex.chartparsing
{
    /**
	 * Handler to disambiguate edges.
	 */
    public interface AmbiguitiesHandler
	{

		/**
		 * Disambiguate two edges
		 * @param e0 Edge 1
		 * @param e1 Edge 2
		 * @param tdp Parser
		 */
		int disambiguate(Edge e0, Edge e1, TopDownParser tdp);


	}
}
