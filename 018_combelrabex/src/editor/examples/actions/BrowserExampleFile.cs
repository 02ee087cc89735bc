/*
 * Writer whose image column holds the MathML itself, so the browser renders it; the source column
 * shows either the formatted source or a placeholder.
 */
namespace com.belrabex.editor.examples.actions {
	public class BrowserExampleFile : ExampleFile {
		public BrowserExampleFile(string name, bool mathml) : base(name, mathml) {
		}

		public override void renderMathml(string m, string p) {
			sb.add("<tr>");
			sb.add("<td class=\"src\">");
			if (withMathml) sb.add(p); else sb.add("&lt;math ...");
			sb.add("</td>");
			sb.add("<td class=\"img\">");
			sb.add(m);
			sb.add("</td>");
			sb.add("</tr>");
		}
	}

}
