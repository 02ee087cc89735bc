namespace com.belrabex.editor.formula
{
	/**
	 * A class for useful integer methods.
	 */
	public class IntegerTools {
		/**
		 * Returns max integer value between two params.
		 */
		public static int max(int x,int y) {
			// When x and y are equal, y is returned.
			if(x>y) return x;
			return y;
		}

		/**
		 * Returns min integer value between two params.
		 */
		public static int min(int x,int y) {
			// When x and y are equal, y is returned.
			if(x<y) return x;
			return y;
		}
	}
}
