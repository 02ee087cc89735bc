/*
 * Wraps the DateTime captured by now() and reports it in milliseconds.
 */
using System;

namespace com.belrabex.std {
	public class Date {
		private DateTime date;
		
		private Date(DateTime d) {
			date = d;
		}
		
		public static Date now() {
			DateTime daux = DateTime.Now;
			return new Date(daux);
		}
		
		public double getTime() {
			// Ticks are 100-nanosecond units, so the long division by 10000 gives whole
			// milliseconds: 25000 ticks give 2.
			return date.Ticks / 10000;
		}
	}
}
