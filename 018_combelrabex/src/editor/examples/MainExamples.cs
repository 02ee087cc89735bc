/*
 * Drives generation of the example gallery. It loads the test list from tests/examples, mapping
 * its category, formula and test entries to classes here, and registers a pair of example writers
 * (with and without MathML source) for each selected output kind. It then runs the tests, which
 * fill and save those writers through the shared Context, and finally raises an exception if any
 * test failed. Command-line arguments choose the kinds; with none, all six kinds are produced.
 */
using System;
using com.belrabex.util.test;
using com.belrabex.editor.examples.actions;
using com.belrabex.system;
namespace com.belrabex.editor.examples {
	public class MainExamples {
		public const string TESTS_PATH = "tests/examples";
		private string name = "";
		private string[] ops = null;
		public void run() {
			Console.WriteLine("Current path: " + Storage.getCurrentPath());
			TestList tl = new TestList();
			Context ct = new Context();
			ct.setName(name);
			tl.setContext(ct);
			tl.addClass("category", typeof(Category));
			tl.addClass("formula", typeof(Formula));
			tl.addClass("test", typeof(TestExampleFile));
			tl.loadTestList("examples", TESTS_PATH);
			string n;
			// A non-empty name becomes a suffix: name "x" gives writer names like "-png-x".
			if (name.Length > 0) {
				n = "-" + name;
			} else {
				n = "";
			}
			// Both writers in a pair share a name; their file names differ only through
			// getFileName's "-no-src" suffix.
			if (condition("png")) {
				ct.addExampleFile(new PngExampleFile("-png" + n, true));
				ct.addExampleFile(new PngExampleFile("-png" + n, false));
			}
			if (condition("swf")) {
				ct.addExampleFile(new FlashExampleFile("-swf" + n, true));
				ct.addExampleFile(new FlashExampleFile("-swf" + n, false));
			}
			if (condition("browser")) {
				ct.addExampleFile(new BrowserExampleFile("-browser" + n, true));
				ct.addExampleFile(new BrowserExampleFile("-browser" + n, false));
			}
			if (condition("js")) {
				ct.addExampleFile(new JSExampleFile("-js" + n, true));
				ct.addExampleFile(new JSExampleFile("-js" + n, false));
			}
			if (condition("latex")) {
				ct.addExampleFile(new LatexExampleFile("-latex" + n, true));
				ct.addExampleFile(new LatexExampleFile("-latex" + n, false));
			}
			if (condition("accessibility")) {
				ct.addExampleFile(new AccessibilityExampleFile("-accessibility" + n, true, "en"));
				ct.addExampleFile(new AccessibilityExampleFile("-accessibility" + n, false, "en"));
			}
			tl.execute();
			tl.raiseExceptionOnError();
		}

		/// <summary>
		/// Any arguments are copied into ops; with no arguments ops stays null, which condition
		/// treats as "all kinds".
		/// </summary>
		public static void main(string[] args) {
			MainExamples me = new MainExamples();
			if (args.Length > 0) {
				me.ops = new string[args.Length];
				for (int i = 0; i < args.Length; i++) {
					me.ops[i] = args[i];
				}
			}
			me.run();
		}
		public const bool DO_REFERENCE = true;
		/// <summary>
		/// Exact, case-sensitive match: "png" selects PNG output, "PNG" does not.
		/// </summary>
		public bool condition(string op) {
			if (ops == null) return true;
			for (int i = 0; i < ops.Length; i++) {
				if (ops[i].Equals(op)) return true;
			}
			return false;
		}

		public MainExamples() {
		}

	}

}
