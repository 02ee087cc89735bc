/*
 * Boxed boolean with shared TRUE and FALSE instances; valueOf always returns a new object, so
 * compare values with Equals rather than by reference.
 */
using System;
using com.belrabex.std;

namespace com.belrabex.std{
	public class StdBoolean {
		public static StdBoolean TRUE = new StdBoolean(true);
		public static StdBoolean FALSE = new StdBoolean(false);
		
		private bool b;
		public StdBoolean (bool b) {
			this.b = b;
		}
		
		public override String ToString() {
			if (b)
				return "true";
			else
				return "false";
		}
		
		public bool booleanValue () {
			return this.b;
		}
		
		public static StdBoolean valueOf(string str) {
			// Boolean.Parse accepts true or false in any case, with surrounding whitespace, and
			// throws on anything else.
			return new StdBoolean(Boolean.Parse(str));
		}
		
		public static StdBoolean valueOf(bool b) {
			return new StdBoolean(b);
		}
		
		/// <summary>
		/// Equal only when the other object is a StdBoolean holding the same value; null and other
		/// types give false.
		/// </summary>
		public override bool Equals (object obj)
		{
			if (obj == null) {
				return false;
			} else {
				StdBoolean v = obj as StdBoolean;
				if (v == null) {
					return false;
				}
				return this.b == v.b;
			}
		}
	}
}
