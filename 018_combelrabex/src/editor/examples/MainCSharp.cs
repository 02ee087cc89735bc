/*
 * Process entry point that passes the command-line arguments unchanged to MainExamples.main.
 */
namespace com.belrabex.editor.examples {
	public class MainCSharp {
		public MainCSharp() {
		}

		public static void Main(string[] args) {
			MainExamples.main(args);
		}

	}

}
