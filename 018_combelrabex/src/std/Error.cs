/*
 * Exception type built from a message, a wrapped exception, or both.
 */
using System;
namespace com.belrabex.std
{

	public class Error : Exception {
		
		public Error (string message) : base(message) {
			
		}
		/// <summary>
		/// A wrapped exception gets the fixed message "Error" and is kept as InnerException.
		/// </summary>
		public Error (Exception exception) : base("Error", exception) {
			
		}

		public Error (string message, Exception exception) : base(message, exception) {
		
		}
	}
}
