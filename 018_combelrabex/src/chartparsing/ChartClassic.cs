using System;
using com.belrabex.std;


namespace com.belrabex.chartparsing {
	
	/**
	  * Implements the well known Chart Parsing Algorithm.
	  */
	public class ChartClassic : Chart{
		
		public  override EdgeArray getComplete(int i, int j) {
			// Returns null for a cell that has never held an edge.
			return complete[i][j];
		}
		
		public  override EdgeArray getUncomplete(int i, int j) {
			return uncomplete[i][j];
		}

		public override Edge getEdge(int id) {
			return (Edge) edges.get(id);
		}
		
		private com.belrabex.std.Array<object> edges = new com.belrabex.std.Array<object>();
		
		/**
		 * Array of edges of the chart. It contains complete edges (edges that
		 * have reached the end of the right part of a rule.
		 */
		private EdgeArray[][] complete;
		
		/** 
		 * Array of edges of the chart contains not complete edges (edges that 
		 * have not reached the end of the right part of a rule.
		 */
		private EdgeArray[][] uncomplete;
		
		/** Size of the chart.  */
		public  int n_vertices;
		
		/**
		  * Constructs the Chart. The it only reserve some space in memory. It's easy.
		  * @param n: Number of characters
		  */
		public ChartClassic(Grammar g, int n) : base(g) {
			// With n tokens there are n+1 vertices.
			n++;
			n_vertices = n;
			complete = new EdgeArray[n][];
			uncomplete = new EdgeArray[n][];
			for (int i = 0; i < n; i++) {
				complete[i] = new EdgeArray[n];
				uncomplete[i] = new EdgeArray[n];
			}
		}
		
		/**  
		 * Adds a new complete edge to the chart.<br/>
		 * @param start First position in the chart for the new edge.
		 * @param end Second position.
		 * @param rule Id of the rule.
		 * @param gap Position of the dot.
		 * @param prec Precedence of the edge.
		 */ 
		public  Edge addCompleteEdge(int start, int end, int rule, int gap, int prec) {
			// Returns null when an equal edge is already in that cell. Equality ignores id,
			// precedence and the child edge ids.
			Edge ret = new Edge(start, end, rule, gap, prec);
			if (add(complete, ret))
				return ret;
			return null;
		}
		  
		/// <summary>
		/// Replaces entry i of the cell [start][stop]. The new edge takes over the old id, so the
		/// cell must exist and i must be less than its count.
		/// </summary>
		public  Edge changeCompleteEdge(int start, int end, int rule, int gap, int i, int prec) {
			Edge ret = new Edge(start, end, rule, gap, prec);
			change(complete, ret, i);
			return ret;
		}
		
		/**
		 * Adds a new uncomplete edge to the chart.<br/>
		 * @param start First position in the chart for the new edge.
		 * @param end Second position.
		 * @param rule Id of the rule.
		 * @param gap Position of the dot.
		 * @param prec Precedence of the edge.
		 */
		public  Edge addUncompleteEdge(int start, int end, int rule, int gap, int prec) {
			Edge ret = new Edge(start, end, rule, gap, prec);
			if (add(uncomplete, ret))
				return ret;
			return null;
		}

		public void change(EdgeArray[][] ea, Edge e, int i) {
			Edge replaced = ea[e.start][e.stop].array[i];
			ea[e.start][e.stop].array[i] = e;
			e.id = replaced.id;
			edges.set(e.id, e);
		}
		
		/**
		 * Adds an edge to the EdgeArray[][] given in <code>ea</code> and
		 * notifies if the edge is a new edge.
		 * @return true if the edge was actually added to ea (false if the edge
		 * was already in ea).
		 */
		private bool add(EdgeArray[][] ea, Edge e) {
			if (ea[e.start][e.stop] == null) {
				ea[e.start][e.stop] = new EdgeArray();
			}
			bool ret = ea[e.start][e.stop].add(e);
			// Only new edges get ids, so ids stay dense and each id equals the edge's index in
			// edges.
			if (ret) {
				e.id = edges.Length;
				edges.push(e);
			}
			return ret;
		}
		
		/** Prints in screen the edges for debug purposes. */
		public override void  show() {
			// This chart prints to the console, while Chart2 logs through Logger.
			System.Console.WriteLine("-----------------");
			System.Console.WriteLine("Complete");
			show(grammar, complete);
			System.Console.WriteLine("Uncomplete");
			show(grammar, uncomplete);
		}
		
		public override void showCount() {
			System.Console.WriteLine("-----------------");
			System.Console.WriteLine("Complete: " + count(complete));
			System.Console.WriteLine("Uncomplete: " + count(uncomplete));
		}
		
		private void show(Grammar g, EdgeArray[][] eas) {
			for (int i = 0; i < n_vertices; i++) {
				for (int j = 0; j < n_vertices; j++) {
					EdgeArray ea = eas[i][j];
					if (ea != null) {
						for (int k = 0; k < ea.n; k++) {
							Chart.show(g, ea.array[k]);
						}
					}
				}
			}
		}
		
		private int count(EdgeArray[][] eas) {
			int ret = 0;
			for (int i = 0; i < n_vertices; i++) {
				for (int j = 0; j < n_vertices; j++) {
					EdgeArray ea = eas[i][j];
					if (ea != null) {
						ret += ea.n;
					}
				}
			}
			return ret;
		}
		
		/** Getter for size of the Chart. */
		public override int getNVertices() {
			return n_vertices;
		}
		
		public override ChartParsingException getLastError() {
			return null;
		}
		
		public override com.belrabex.std.Array<string> getExpectedTerminals() {
			return new VectorSet<string>();
		}
	}
	
}
