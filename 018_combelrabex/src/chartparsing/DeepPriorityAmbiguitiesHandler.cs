/*
 * Breaks ties between two edges whose rules both have a deep_priorities property, using rule
 * priorities deeper in their derivations. Each derivation is walked with a stack of edges. next0
 * descends the edge0 chain toward a leaf. back climbs out, keeping the highest priority property
 * seen on the way up, and then pushes the next right child. When one stack's top appears in the
 * other, that stack is cut back to the shared edge.
 */
using System;
using com.belrabex.chartparsing;
using com.belrabex.tokens;
using com.belrabex.std;


namespace com.belrabex.chartparsing {
	
	public class DeepPriorityAmbiguitiesHandler : AmbiguitiesHandler{
		public DeepPriorityAmbiguitiesHandler() : base() {
		}
		
		
		public  int disambiguate(Edge e0, Edge e1, TopDownParser tdp) {
			Grammar g = tdp.getGrammar();
			Rule r0 = g.rules[e0.rule];
			Rule r1 = g.rules[e1.rule];
			object priority = r0.getProperty("deep_priorities");
			object priority1 = r1.getProperty("deep_priorities");
			if (priority == null || priority1 == null)
				return Constants.UNKNOWN;
			return computePriorities(e0, e1, tdp);
		}
		
		/// <summary>
		/// The higher accumulated value wins: v1 &gt; v2 returns GREATER, favoring e1, and equal
		/// values give UNKNOWN. Both start at int.MinValue, and the loop ends once either stack is
		/// empty.
		/// </summary>
		public static int computePriorities(Edge e1, Edge e2, TopDownParser tdp) {
			com.belrabex.std.Array<object> ss1 = new com.belrabex.std.Array<object>();
			com.belrabex.std.Array<object> ss2 = new com.belrabex.std.Array<object>();
			Edge n1 = e1;
			Edge n2 = e2;
			int v1 = int.MinValue;
			int v2 = int.MinValue;
			int pos, i;
			bool lastStep = false;
			ss1.push(e1);
			ss2.push(e2);
			while (!ss1.isEmpty() && !ss2.isEmpty()) {
				n1 = (Edge) ss1.peek();
				n2 = (Edge) ss2.peek();
				i = ss2.indexOf(n1);
				if (i >= 0) {
					n2 = (Edge) ss2.get(i);
					ss2 = subStack(ss2, 0, i + 1);
					pos = - 1;
				}
				else {
					pos = ss1.indexOf(n2);
					if (pos >= 0) {
						n1 = (Edge) ss1.get(pos);
						ss1 = subStack(ss1, 0, pos + 1);
					}
				}

				// After a shared edge is found, or after both descents reach terminals, both sides
				// climb; otherwise both descend one more step.
				if (pos >= 0 || i >= 0 || lastStep) {
					v1 = back(tdp, ss1, v1);
					v2 = back(tdp, ss2, v2);
					lastStep = false;
				}
				else {
					n1 = next0(tdp, ss1);
					n2 = next0(tdp, ss2);
					lastStep = n1 == null && n2 == null;
				}
			}
			if (v1 < v2)
				return Constants.LOWER;
			else if (v1 > v2)
				return Constants.GREATER;
			return Constants.UNKNOWN;
		}
		
		private static com.belrabex.std.Array<object> subStack(com.belrabex.std.Array<object> s, int from, int to) {
			com.belrabex.std.Array<object> ss = new com.belrabex.std.Array<object>();
			for (int i = from; i < to; i++) {
				ss.push(s.get(i));
			}
			return ss;
		}
		
		/// <summary>
		/// Follows edge0 while the earlier part is non-empty, then pushes the edge1 child of the
		/// first edge whose earlier part is empty. Returns null at once if the top is a terminal.
		/// </summary>
		public static Edge next0(TopDownParser tdp, com.belrabex.std.Array<object> v) {
			Chart chart = tdp.getChart();
			Edge n = (Edge) v.peek();
			if (n.rule >= Grammar.FIRST_TERMINAL_ID) {
				// n is terminal
				return null;
			}
			else if (n.start0 == n.end0) {
				// epsilon
				Edge t = chart.getEdge(n.edge1);
				v.push(t);
				return t;
			}
			else {
				v.push(chart.getEdge(n.edge0));
				return next0(tdp, v);
			}
		}
		
		/// <summary>
		/// Pops the top edge, then pops each parent whose edge1 is that edge, folding the parent's
		/// priority (missing counts as "0") into the maximum. It then pushes the edge1 child of the
		/// first parent that does not link the popped edge. Example: priorities "3" then none give
		/// max 3.
		/// </summary>
		public static int back(TopDownParser tdp, com.belrabex.std.Array<object> v, int prio) {
			if (v.isEmpty())
				return prio;
			Edge n = (Edge) v.pop();
			Chart chart = tdp.getChart();
			if (v.isEmpty())
				return prio;
			Edge nn = (Edge) v.peek();
			while (nn.edge1 == n.id) {
				Rule r = tdp.getGrammar().rules[nn.rule];
				object p = r.getProperty("priority");
				if (p == null)
					p = "0";
				// The property must be a string holding an integer.
				prio = System.Math.Max(Std.parseInt((string) p), prio);
				v.pop();
				if (v.isEmpty())
					return prio;
				n = nn;
				nn = (Edge) v.peek();
			}
			Edge t = chart.getEdge(nn.edge1);
			v.push(t);
			return prio;
		}
	}
}
