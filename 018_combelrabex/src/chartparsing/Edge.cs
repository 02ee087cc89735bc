/*
 * Chart edge covering vertices start..stop, with dot symbols of its rule already matched; a rule
 * id at or above Grammar.FIRST_TERMINAL_ID is a terminal. start0/end0/edge0 and start1/end1/edge1
 * record the two parts the edge was built from. Equality ignores id, precedence, edge0 and edge1,
 * so edges with the same spans from different derivations count as duplicates.
 */
namespace com.belrabex.chartparsing {
	/**
	  * Defines an Edge for the chart parsing.
	  */
	public class Edge{
		/** Positions in the chart */
		public int start, stop;
		
		/** Linguistic rule */
		public int rule;
		
		/** Position of a symbol in the right part of a rule. */
		public int dot;
		public int precedence;
		
		/** Identifier of the edge. */
		public int id;
		
		public int start0, end0, edge0;
		public int start1, end1, edge1;
		
		public Edge(int start, int stop, int rule, int found, int prec) : base() {
			this.start = start;
			this.stop = stop;
			this.rule = rule;
			dot = found;
			precedence = prec;
		}
		
		public bool isTerminalRule() {
			return rule >= Grammar.FIRST_TERMINAL_ID;
		}
		
		public override bool Equals(object o) {
			if (o is Edge) {
				Edge p = (Edge) o;
				return start == p.start
					&& stop == p.stop
					&& rule == p.rule
					&& dot == p.dot
					&& start0 == p.start0
					&& end0 == p.end0
					&& start1 == p.start1
					&& end1 == p.end1;
			}
			else
				return false;
		}

		/// <summary>
		/// A terminal edge is always complete; a rule edge is complete once dot equals the rhs
		/// length.
		/// </summary>
		public bool isComplete(Grammar g) {
			if (Rule.isNonTerminal(rule)) {
				Rule r = g.rules[rule];
				return r.rhs.Length == dot;
			}
			else {
				return true;
			}
		}
		
		
		public int getLhs(Grammar g) {
			if (Rule.isNonTerminal(rule)) {
				return g.rules[rule].lhs;
			}
			else {
				return rule;
			}
		}
		
		/// <summary>
		/// Precondition: a rule edge that is not yet complete, since rhs[dot] has no entry once the
		/// dot reaches the end.
		/// </summary>
		public int getDotSymbol(Grammar g) {
			if (Rule.isNonTerminal(rule)) {
				return g.rules[rule].rhs[dot];
			}
			else {
				throw new com.belrabex.std.Error("Expected non terminal rule.");
			}
		}
	}
}
