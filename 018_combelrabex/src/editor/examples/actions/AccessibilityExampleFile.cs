/*
 * Example writer that shows each formula as accessible text in the chosen language next to its
 * MathML and PNG image, using the public services in both directions. The round trip back to
 * MathML decides whether the row gets the footnote marker. A service failure becomes visible
 * "error: " text in the page instead of stopping the run.
 */
using com.belrabex.editor.services;
using com.belrabex.std;

namespace com.belrabex.editor.examples.actions {
	public class AccessibilityExampleFile : TransformationExampleFile {
		public string lang;

		public AccessibilityExampleFile(string name, bool mathml, string lang) : base(name, mathml) {
			this.lang = lang;
		}

		/// <summary>
		/// Added after the base closes the table, so the footnote comes after it.
		/// </summary>
		public override void end() {
			base.end();
			sb.add("<div class=\"footnote\"><a name=\"asterisk\"><sup>(1)</sup>The conversion from accessible text to MathML is no exactly the inverse of the MathML to accessible text operation.</a></div>");
		}

		public override string serviceTransformation(string mathml) {
			PublicServicesInterface s = PublicServices.getInstance();
			try {
				return s.mathml2accessible(mathml, lang, null);
			} catch (ServicesException ex) {
				return "error: " + ex.Message;
			}
		}

		public override string serviceMathml(string transformation) {
			PublicServicesInterface s = PublicServices.getInstance();
			try {
				return s.accessible2mathml(transformation, lang, null);
			} catch (ServicesException ex) {
				return "error: " + ex.Message;
			}
		}
	}

}
