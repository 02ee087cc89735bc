namespace com.belrabex.chartparsing {
	// This class contains definitions for some basic constants
	public class Constants{
		
		public Constants() : base() {
		}
		
		/// <summary>
		/// LOWER and GREATER have opposite signs, like a comparer, and UNKNOWN (0) means no
		/// preference. These are ordinary static fields, so they can be reassigned.
		/// </summary>
		public static int LOWER = 1;
		
		public static int GREATER = - 1;
		
		public static int UNKNOWN = 0;
		
		public static int ACCEPT = 1;
		
		public static int IGNORE = - 1;
	}
}
