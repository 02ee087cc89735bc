using System;


namespace com.belrabex.chartparsing {
	
	/** Array to save edge objects. */
	public class EdgeArray{
		public EdgeArray() : base() {
		}
		
		/** Stored edges. */
		public Edge[] array;
		
		/** Number of edges in the array. */
		public int n;
		
		/** 
		 * Adds an edge into the EdgeArray of the chart. <br/>
		 * It checks if the edge is already the array, if it is in it, it returns false.
		 */
		public bool add(Edge edge) {
			// The duplicate check uses Edge.Equals and is linear, so each add costs O(n).
			for (int i = 0; i < n; i++) {
				if (array[i].Equals(edge))
					return false;
			}
			allocate();
			array[n] = edge;
			n++;
			return true;
		}
		
		/**
		 * Grows the array by 10 more edges when it is full.
		 */
		private void allocate() {
			if (array == null || n >= array.Length) {
				Edge[] oldArray = array;
				// Grows by 10 slots at a time, e.g. 10 to 20. The array is null until the first
				// add, so read n before array.
				array = new Edge[n + 10];
				if (oldArray != null)
					Array.Copy(oldArray, 0, array, 0, n);
			}
		}
		
		/// <summary>
		/// Duplicates already present are skipped.
		/// </summary>
		public void addAll(EdgeArray ea) {
			for (int i = 0; i < ea.n; i++)
				add(ea.array[i]);
		}
	}
}
