/*
 * Parse error that may carry a trace of objects. The (str, a, b) form stores a single long[2]
 * position pair.
 */
using System;
using com.belrabex.tokens;
using com.belrabex.std;


namespace com.belrabex.chartparsing {
	
	public class ChartParsingException : System.Exception{
		
		public ChartParsingException(string str) : base(str) {
		}
		
		public ChartParsingException(string str, com.belrabex.std.Array<object> trace) : base(str) {
			this.trace = trace;
		}
		
		private com.belrabex.std.Array<object> trace;
		
		public ChartParsingException(string str, int a, int b) : base(str) {
			trace = new com.belrabex.std.Array<object>();
			long[] positions = new long[2];
			positions[0] = a;
			positions[1] = b;
			trace.push(positions);
		}

		public com.belrabex.std.Array<object> getTrace() {
			return trace;
		}

		/// <summary>
		/// Needs a non-empty trace whose last entry is a long[]; the single-string constructor
		/// leaves trace null.
		/// </summary>
		public long[] getTopPositions() {
			return (long[]) trace.get(trace.Length - 1);
		}
	}
}
