/*
 * Rebuilds a parse tree by searching the chart instead of following stored links. Starting with
 * the goal category over the whole input, it tries split points for a rule's right-hand side. It
 * takes the first split where every part has a complete edge, recursing into each part the same
 * way.
 */
using System;
using com.belrabex.tokens;


namespace com.belrabex.chartparsing {
	
	public class ChartUtilsForClassic{
		public  Chart chart;
		public  Grammar grammar;
		public  int goal;
		
		public ChartUtilsForClassic(Grammar grammar, int goal, Chart chart) : base() {
			this.goal = goal;
			this.grammar = grammar;
			this.chart = chart;
		}
		
		/// <summary>
		/// Covers vertex 0 to the last vertex, i.e. the whole input.
		/// </summary>
		public ChartNode getTree() {
			return find(0, chart.getNVertices() - 1, goal);
		}
		
		public ChartNode findRule(int x0, int x1, Rule r) {
			ChartNode cn = find(x0, x1, 0, r.rhs);
			cn.rule = r.id;
			return cn;
		}
		
		/// <summary>
		/// Assumes an edge for cat exists over x0..x1; the first one found decides the rule. A
		/// terminal edge becomes a leaf.
		/// </summary>
		private ChartNode find(int x0, int x1, int cat) {
			Edge e = chart.findEdgeWithCategory(x0, x1, cat);
			if (e.rule < Grammar.FIRST_TERMINAL_ID) {
				Rule r = grammar.rules[e.rule];
				ChartNode cn = find(x0, x1, 0, r.rhs);
				cn.rule = e.rule;
				return cn;
			}

			{
				ChartNode ret = new ChartNode();
				ret.start = x0;
				ret.end = x1;
				ret.children = new ChartNode[0];
				ret.terminal = grammar.terminal[e.rule - Grammar.FIRST_TERMINAL_ID];
				ret.isTerminal = true;
				return ret;
			}
			
		}
		
		/// <summary>
		/// Matches symbols cs[i0..] to x0..x1, giving each symbol at least one token because i
		/// starts at x0 + 1. An empty span succeeds only when no symbols remain. Example: cs = {A,
		/// B} over 0..3 tries A on 0..1 with B on 1..3, then A on 0..2, and so on.
		/// </summary>
		private ChartNode find(int x0, int x1, int i0, int[] cs) {
			if (x0 < x1 && i0 >= cs.Length) {
				return null;
			}
			if (!(x0 < x1)) {
				if (!(i0 < cs.Length))
					return emptyChartNode(x0, x1);
				return null;
			}
			for (int i = x0 + 1; i <= x1; i++) {
				Edge e = chart.findEdgeWithCategory(x0, i, cs[i0]);
				if (e != null) {
					ChartNode cn1;
					ChartNode cn0 = find(i, x1, i0 + 1, cs);
					if (cn0 != null) {
						cn1 = find(x0, i, cs[i0]);
						ChartNode cn = new ChartNode();
						cn.start = x0;
						cn.end = x1;
						cn.children = new ChartNode[cn0.children.Length + 1];
						// Shifts the rest's children right by one and puts the first symbol's
						// subtree in front.
						Array.Copy(cn0.children, 0, cn.children, 1, cn0.children.Length);
						cn.children[0] = cn1;
						return cn;
					}
				}
			}
			return null;
		}
		
		private ChartNode emptyChartNode(int x0, int x1) {
			ChartNode ret = new ChartNode();
			ret.start = x0;
			ret.end = x1;
			ret.children = new ChartNode[0];
			return ret;
		}
		
		/// <summary>
		/// Prints only rule ids, nested as in the tree.
		/// </summary>
		public string toRules(ChartNode cn, Tokens tokens) {
			string str = "";
			str += cn.rule;
			if (cn.children.Length > 0) {
				str += "(";
				for (int i = 0; i < cn.children.Length; i++) {
					if (i > 0)
						str += " ";
					str += toRules(cn.children[i], tokens);
				}
				str += ")";
			}
			return str;
		}
	}
}
