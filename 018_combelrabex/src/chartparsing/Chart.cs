/*
 * Base class for a parse chart whose subclasses store complete and uncomplete edges. This class
 * builds lookups on the two span queries getComplete and getUncomplete, and formats edges for
 * debug logging. An edge's rule id below Grammar.FIRST_TERMINAL_ID indexes grammar.rules; larger
 * ids name a terminal directly.
 */
using System;
using StringBuf = com.belrabex.std.StringBuf;


namespace com.belrabex.chartparsing {
	
	public abstract class Chart{
		public Chart(Grammar g) : base() {
			grammar = g;
		}
		
		public Grammar grammar;
		
		public abstract EdgeArray getComplete(int i, int j);
		
		public abstract EdgeArray getUncomplete(int i, int j);
		
		/// <summary>
		/// Returns the first complete edge over exactly x0..x1 that is either a rule edge whose lhs
		/// is cat or a terminal edge whose id equals cat. Returns null when the span has no array
		/// or nothing matches.
		/// </summary>
		public Edge findEdgeWithCategory(int x0, int x1, int cat) {
			EdgeArray ea = getComplete(x0, x1);
			if (ea == null)
				return null;
			for (int i = 0; i < ea.n; i++) {
				Edge q = ea.array[i];
				if (q.rule < Grammar.FIRST_TERMINAL_ID) {
					Rule r = grammar.rules[q.rule];
					if (r.lhs == cat)
						return q;
				}
				else if (q.rule == cat) {
					return q;
				}
			}
			return null;
		}
		
		/// <summary>
		/// Collects uncomplete edges ending at vertex i from every start 0..i into a new array;
		/// EdgeArray.add drops duplicates.
		/// </summary>
		public EdgeArray getUncompleteWithGap(int i) {
			EdgeArray ret = new EdgeArray();
			for (int j = 0; j <= i; j++) {
				EdgeArray ea = getUncomplete(j, i);
				if (ea != null) {
					ret.addAll(ea);
				}
			}
			return ret;
		}
		
		/// <summary>
		/// Prints id, span, rule and dot, then the rule with ". " before the symbol at the dot (no
		/// marker once the dot is past the end), then precedence and both child spans with their
		/// edge ids.
		/// </summary>
		public static string toString2(Grammar g, Edge edge) {
			StringBuf sbf = new StringBuf();
			sbf.add(edge.id + ": ");
			sbf.add("(");
			sbf.add(edge.start);
			sbf.add(",");
			sbf.add(edge.stop);
			sbf.add(") ");
			sbf.add("[rule=" + edge.rule + ",dot=" + edge.dot + "] ");
			if (edge.rule >= Grammar.FIRST_TERMINAL_ID) {
				string str = g.ruleToString(edge.rule);
				sbf.add(str);
			}
			else {
				Rule r = g.rules[edge.rule];
				sbf.add(g.ruleToString(r.lhs));
				sbf.add(" -> ");
				for (int i = 0; i < r.rhs.Length; i++) {
					if (i > 0)
						sbf.add(" ");
					if (i == edge.dot) {
						sbf.add(". ");
					}
					sbf.add(g.ruleToString(r.rhs[i]));
				}
			}
			sbf.add(" [prec=" + edge.precedence + ",id=" + edge.rule + "]");
			sbf.add(" (" + edge.start0 + "," + edge.end0 + "," + edge.edge0 + "|");
			sbf.add(edge.start1 + "," + edge.end1 + "," + edge.edge1 + ")");
			return sbf.ToString();
		}
		
		public static void  show(Grammar g, Edge edge) {
			Logger.finest(toString2(g, edge));
		}

		public abstract Edge getEdge(int id);
		
		public abstract void  show();
		
		public abstract void  showCount();
		
		public abstract int getNVertices();
		
		public abstract ChartParsingException getLastError();
		
		public abstract com.belrabex.std.Array<string> getExpectedTerminals();
	}
}
