/*
 * Chart that indexes edges by vertex and symbol instead of by span pair. Each vertex has a row of
 * SymbolNodes: the first posTerminal slots belong to nonterminal categories, and extra slots are
 * appended on demand for terminals, with ts[i] holding the terminal id of each extra slot.
 * Complete edges are filed under their start vertex and lhs, uncomplete ones under their stop
 * vertex and symbol. Every newly stored edge gets a sequential id into edges so getEdge can find
 * it again.
 */
using System;
using com.belrabex.tokens;
using com.belrabex.std;


namespace com.belrabex.chartparsing {
	
	public class Chart2 : Chart{
		
		public const bool OPTIMIZATION1 = false; 
		 
		public int n_vertices;
		
		/// <summary>
		/// Every registered edge, stored at the index equal to its id.
		/// </summary>
		private com.belrabex.std.Array<object> edges = new com.belrabex.std.Array<object>();
		
		/// <summary>
		/// Number of nonterminal categories; in row i, slot posTerminal + k belongs to terminal
		/// ts[i][k].
		/// </summary>
		private int posTerminal;
		
		/** Array of symbol nodes in the chart. */
 
		private SymbolNode[][] sn;
		
		/// <summary>
		/// For each vertex, the terminal ids of the extra slots, in slot order.
		/// </summary>
		private int[][] ts;
		
		public ChartParsingException lastError;
		
		/**
		  * Constructs the Chart. The it only reserve some space in memory. It's easy.
		  * @param n: Number of characters
		  */
		public Chart2(Grammar g, int n) : base(g) {
			// n tokens give n + 1 vertices.
			n++;
			n_vertices = n;
			posTerminal = g.categories.Length;
			sn = new SymbolNode[n_vertices][];
			for (int i = 0; i < n_vertices; i++)
				sn[i] = new SymbolNode[posTerminal];
			
			ts = new int[n_vertices][];
			for (int i = 0; i < n_vertices; i++)
				ts[i] = new int[0];
		}
		
		public override EdgeArray getComplete(int start, int stop) {
			EdgeArray ret = new EdgeArray();
			// Scans every slot of the start vertex, nonterminal and terminal, and keeps the
			// complete edges that stop at stop.
			for (int b = 0; b < posTerminal + ts[start].Length; b++) {
				SymbolNode sn0 = sn[start][b];
				if (sn0 != null) {
					EdgeArray ea = sn0.complete;
					for (int a = 0; a < ea.n; a++)
						if (ea.array[a].stop == stop)
							ret.add(ea.array[a]);
				}
			}
			return ret;
		}

		
		public override EdgeArray getUncomplete(int start, int end) {
			EdgeArray ret = new EdgeArray();
			// Same scan on the end vertex, keeping uncomplete edges that begin at start.
			for (int b = 0; b < posTerminal + ts[end].Length; b++) {
				SymbolNode sn0 = sn[end][b];
				if (sn0 != null) {
					EdgeArray ea = sn0.uncomplete;
					for (int a = 0; a < ea.n; a++)
						if (ea.array[a].start == start)
							ret.add(ea.array[a]);
				}
			}
			return ret;
		}
		
		public  EdgeArray getCompleteWithStart(int start, int category) {
			return getEdge(true, start, category);
		}
		
		public  EdgeArray getUncompleteWithGap(int stop, int category) {
			return getEdge(false, stop, category);
		}
		
		public override Edge getEdge(int id) {
			return (Edge) edges.get(id);
		}
		
		/// <summary>
		/// Terminals are looked up among the row's extra slots. Returns null when the terminal slot
		/// or the node is absent; otherwise returns the live EdgeArray, not a copy.
		/// </summary>
		private EdgeArray getEdge(bool complete, int i, int category) {
			SymbolNode sn0;
			if (Rule.isNonTerminal(category)) {
				sn0 = sn[i][category];
			}
			else {
				int a = findTerminal(i, category);
				if (a < 0)
					return null;
				sn0 = sn[i][posTerminal + a];
			}
			if (sn0 == null)
				return null;
			if (complete)
				return sn0.complete;
			return sn0.uncomplete;
		}
		
		/**
		 * Adds a new edge rule to the chart.<br/>
		 * @param lhs the left hand side, that is, the non terminal category of the rule.<br/>
		 */
		public Edge addCompleteWithStart(int lhs, Edge e) {
				if (add(true, lhs, e))
					return e;
				return null;
		}
		
		
		public Edge addUncompleteWithGap(int lhs, Edge e) {
				if (add(false, lhs, e))
					return e;
				return null;
		}
		
	   
		/// <summary>
		/// For a terminal with no slot at vertex i, one is created first, so this query can grow
		/// the row.
		/// </summary>
		public bool isConsidered(int i, int B) {
			if (grammar.isTerminalCategory(B)) {
				int a = findTerminal(i, B);
				if (a < 0)
					a = addTerminal(i, B);
				B = posTerminal + a;
			}
			SymbolNode sn0 = sn[i][B];
			if (sn0 != null)
				return sn0.considered;
			return false;
		}
		
		/// <summary>
		/// A terminal B must already have a slot at vertex i, as isConsidered creates; a missing
		/// node is created before the flag is set.
		/// </summary>
		public void setConsidering(int i, int B, bool b) {
			SymbolNode[] stVector = sn[i];
			if (grammar.isTerminalCategory(B)) {
				int aa = findTerminal(i, B);
				B = posTerminal + aa;
			}
			if (stVector[B] == null)
				stVector[B] = new SymbolNode();
			stVector[B].considered = b;
		}
		
		/// <summary>
		/// Precondition: lhs is a nonterminal with a node at start, since it indexes the row
		/// directly.
		/// </summary>
		public Edge getCompleteWithCategory(int start, int stop, int lhs) {
				EdgeArray ea = sn[start][lhs].complete;
				for (int a = 0; a < ea.n; a++)
					if (ea.array[a].stop == stop)
						return ea.array[a];
				return null;
		}
		
		/// <summary>
		/// Complete edges go under (start, lhs); uncomplete ones go under (stop, lhs), with lhs
		/// first mapped to a terminal slot, creating one if needed. Only an edge not already
		/// present by Edge.Equals is registered and given an id.
		/// </summary>
		private  bool add(bool isComplete, int lhs, Edge e) {
			bool ret;
			if (isComplete) {
				if(sn[e.start][lhs] == null)
				    sn[e.start][lhs] = new SymbolNode();
				EdgeArray ea = sn[e.start][lhs].complete;
				ret = ea.add(e);
			}
			else {
				if (grammar.isTerminalCategory(lhs)) {
					int i = findTerminal(e.stop, lhs);
					if (i < 0) {
						i = addTerminal(e.stop, lhs);
						lhs = i + posTerminal;
					}
					else {
						lhs = i + posTerminal;
					}
				}
				if(sn[e.stop][lhs] == null)
				    sn[e.stop][lhs] = new SymbolNode();
				EdgeArray ea1 = sn[e.stop][lhs].uncomplete;
				ret = ea1.add(e);
			}
			if (ret) {
				addNotify(e);
			}
			return ret;
		}
		
		/// <summary>
		/// Ids equal positions in edges, which is what getEdge(id) relies on.
		/// </summary>
		public  void addNotify(Edge e) {
			e.id = edges.Length;
			edges.push(e);
		}
		
		/// <summary>
		/// Overwrites the edge stored under an existing id and gives the new edge that id.
		/// </summary>
		public  void changeNotify(int id, Edge e) {
			e.id = id;
			edges.set(id, e);
		}
		
		/// <summary>
		/// Always appends a new slot for the terminal at vertex i, even if one exists. It then
		/// stores a complete terminal edge i..j with dot 1.
		/// </summary>
		public void addTerminal(int i, int j, int terminal) {
			int k = addTerminal(i, terminal);
			Edge e = new Edge(i, j, terminal, 1, 0);
			EdgeArray ea = sn[i][posTerminal + k].complete;
			ea.add(e);
			addNotify(e);
		}
		
		/// <summary>
		/// Grows row i and ts[i] by one entry each. Returns the new ts index k, whose node sits at
		/// posTerminal + k while both arrays grow together.
		/// </summary>
		private int addTerminal(int i, int terminal) {
			int ret = addTerminal(ts, i, terminal);
			int l = sn[i].Length;
			SymbolNode sn1 = new SymbolNode();
			SymbolNode[] st = new SymbolNode[l + 1];
			Array.Copy(sn[i], 0, st, 0, l);
			sn[i] = st;
			sn[i][l] = sn1;
			return ret;
		}
		
		private int addTerminal(int[][] ts, int i, int terminal) {
			int l = ts[i].Length;
			int[] t = new int[l + 1];
			Array.Copy(ts[i], 0, t, 0, l);
			ts[i] = t;
			ts[i][l] = terminal;
			return l;
			
		}
		
		public override void  show() {
			Logger.finestln(ToString());
		}  
		
		public override string ToString() {
			StringBuf sbf = new StringBuf();
			sbf.add("-----------------\n");
			sbf.add("Complete\n");
			sbf.add(ToString(grammar, true));
			sbf.add("Uncomplete\n");
			sbf.add(ToString(grammar, false));
			return sbf.ToString();
		}
		
		public override void  showCount() {
			Logger.finestln("-----------------");
			Logger.finestln("Complete: " + count(true));
			Logger.finestln("Uncomplete: " + count(false));
		}
		
		private string ToString(Grammar g, bool complete) {
			StringBuf sbf = new StringBuf();
			for (int i = 0; i < n_vertices; i++) {
				SymbolNode[] st = sn[i];
				for (int a = 0; a < st.Length; a++) {
					SymbolNode s = st[a];
					if (s == null)
						continue;
					EdgeArray eai;
					if (complete)
						eai = s.complete;
					else
						eai = s.uncomplete;
					if(eai != null)
						for (int b = 0; b < eai.n; b++) {
							Edge e = eai.array[b];
							// Edges whose dot is 0 are left out of the listing.
							if (e.dot != 0) {
								sbf.add(toString2(g, e));
								sbf.add("\n");
							}
						}
				}
			}
			return sbf.ToString();
		}
		
		private int count(bool complete) {
				int ret = 0;
				for (int i = 0; i < n_vertices; i++) {
					SymbolNode[] st = sn[i];
					for (int l = 0; l < st.Length; l++) {
						SymbolNode s = st[l];
						if (s != null) {
							if (complete)
								ret += s.complete.n;
							else
								ret += s.uncomplete.n;
						}
					}
				}
				return ret;
		}
		
		/** Getter for size of the Chart. */
		public override int getNVertices() {
			return n_vertices;
		}
		
		/// <summary>
		/// Linear search returning the offset within ts[i] (not yet shifted by posTerminal), or -1.
		/// </summary>
		private int findTerminal(int i, int terminal) {
			int[] t = ts[i];
			for (int n = t.Length, a = 0; a < n; a++) {
				if (t[a] == terminal)
					return a;
			}
			return - 1;
		}
		
		public override ChartParsingException getLastError() {
			return lastError;
		}
		
		public void expectedTerminals(int i, int B) {
		}
		
		private int tExpected;
		
		private com.belrabex.std.Array<int> expected;
		
		public override com.belrabex.std.Array<string> getExpectedTerminals() {
			return new com.belrabex.std.Array<string>();
		}
	}
	
}
