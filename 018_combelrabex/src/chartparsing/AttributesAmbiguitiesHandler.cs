/*
 * Compares the rules behind two edges by named properties. Each name in positive favors the rule
 * that has that property, and each name in negative counts against it. The first name that tells
 * the two rules apart decides the result.
 */
using com.belrabex.chartparsing;
using com.belrabex.tokens;
using com.belrabex.std;


namespace com.belrabex.chartparsing {
	public class AttributesAmbiguitiesHandler : AmbiguitiesHandler{
		private string[] positive;
		private string[] negative;
		
		public AttributesAmbiguitiesHandler(string[] positive, string[] negative) : base() {
			this.positive = positive;
			this.negative = negative;
		}
		
		
		/// <summary>
		/// All positive names are checked before any negative one. A property present on both
		/// rules, or on neither, falls through to the next name. Returns GREATER when e0 wins,
		/// LOWER when e1 wins, and UNKNOWN when no name separates them or both lists are null.
		/// </summary>
		public  int disambiguate(Edge e0, Edge e1, TopDownParser tdp) {
			Grammar g = tdp.getGrammar();
			Rule r0 = g.rules[e0.rule];
			Rule r1 = g.rules[e1.rule];
			if(positive != null){
				for(int i = 0; i < positive.Length; i++) {
					object ma = r0.getProperty(positive[i]);
					object mb = r1.getProperty(positive[i]);
					if(ma != null && mb == null) return Constants.GREATER;
					if(ma == null && mb != null) return Constants.LOWER;
				}
			}
			if(negative != null){
				for(int i = 0; i < negative.Length; i++) {
					object ma = r0.getProperty(negative[i]);
					object mb = r1.getProperty(negative[i]);
					if(ma != null && mb == null) return Constants.LOWER;
					if(ma == null && mb != null) return Constants.GREATER;
				}
			}
			return Constants.UNKNOWN;
		}
	}
}
