/*
 * Rebuilds a ChartNode tree from a chart edge by following the links each edge stores, and prints
 * such trees. For a rule edge, edge1 names the edge for the last matched symbol and edge0 the same
 * rule's edge one dot earlier. Walking edge0 back therefore yields the children from right to
 * left.
 */
using System;
using com.belrabex.tokens;
using com.belrabex.std;


namespace com.belrabex.chartparsing {
	
	public class ChartTree{
		public Chart chart;
		public Grammar grammar;
		public int goal;
		
		public ChartTree(Grammar grammar, int goal, Chart chart) : base() {
			this.goal = goal;
			this.grammar = grammar;
			this.chart = chart;
		}
		
		/// <summary>
		/// One-line form: the rule id prefix for rule nodes, then the category or a quoted token
		/// (or empty), then the children in parentheses. children must be non-null.
		/// </summary>
		public static string toString2(ChartNode cn, Tokens tokens) {
			string str = "";
			if (cn.rule < Grammar.FIRST_TERMINAL_ID)
				str += cn.rule + ":";
			if (!cn.isTerminal) {
				str += cn.category;
			}
			else {
				if (!cn.isEmpty()) {
					str += "`" + tokens.getVector().get(cn.start) + "`";
				}
				else
					str += "empty";
			}
			if (cn.children.Length > 0) {
				str += "( ";
				for (int i = 0; i < cn.children.Length; i++) {
					if (i > 0)
						str += " ";
					str += toString2(cn.children[i], tokens);
				}
				str += " )";
			}
			return str;
		}
		
		/// <summary>
		/// Multi-line form with one node per line, indented by depth, each followed by its span.
		/// </summary>
		public string toString3(ChartNode cn, Tokens tokens, int depth) {
			string str = "";
			for (int i = 0; i < depth; i++)
				str += "|  ";
			if (!cn.isTerminal) {
				str += cn.category + ":" + cn.rule;
			}
			else {
				if (!cn.isEmpty()) {
					str += "`" + tokens.getVector().get(cn.start) + "`";
				}
				else
					str += "empty";
			}
			str += " (" + cn.start + "," + cn.end + ")";
			if (cn.children.Length > 0) {
				str += "\n";
				for (int i = 0; i < cn.children.Length; i++) {
					str += toString3(cn.children[i], tokens, depth + 1);
					if (i + 1 < cn.children.Length)
						str += "\n";
				}
			}
			return str;
		}
		
		/// <summary>
		/// Each child edge is turned into a subtree and inserted at the front, so the children end
		/// up in rhs order. A terminal edge becomes a leaf with an empty children array.
		/// </summary>
		public ChartNode getTree(Edge e) {
			Edge next, newNext;
			Array<object> cnl = new Array<object>();
			ChartNode r = new ChartNode();
			next = e;
			if (!e.isTerminalRule()) {
				for (int i = 0; i < grammar.rules[e.rule].rhs.Length; i++) {
					newNext = chart.getEdge(next.edge1);
					cnl.insert(0, getTree(newNext));
					next = chart.getEdge(next.edge0);
				}
				
				Rule q = grammar.rules[e.rule];
				r.category = grammar.categories[q.lhs];
				r.isTerminal = false;
			}
			else {
				// Terminal ids are offset by FIRST_TERMINAL_ID, so id FIRST_TERMINAL_ID + 2 maps
				// to terminal[2].
				r.terminal = grammar.terminal[e.rule - Grammar.FIRST_TERMINAL_ID];
				r.isTerminal = true;
			}
			r.rule = e.rule;
			r.start = e.start;
			r.end = e.stop;
			r.children = new ChartNode[cnl.Length];
			Std.copyInto(cnl, r.children);
			return r;
		}
	}
}
