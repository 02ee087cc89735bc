/*
 * Browser writer variant whose pages also load a script and stylesheet in the head through
 * getCustomHead and start a viewer on window load; rows are written as in BrowserExampleFile.
 */
namespace com.belrabex.editor.examples.actions {
	public class JSExampleFile : BrowserExampleFile {
		public const string JS_HEAD = "      <script type=\"text/javascript\" src=\"../../viewer\"></script>\n       \n       <script type=\"text/javascript\">\n           window.onload = function () {\n               com.belrabex.jsEditor.JsViewerMain.main();\n           }\n       </script>\n       \n       <link type=\"text/css\" rel=\"stylesheet\" media=\"all\" href=\"../../resources/template.css\" />\n";
		public JSExampleFile(string name, bool mathml) : base(name, mathml) {
		}

		public override string getCustomHead() {
			return JS_HEAD;
		}
	}

}
