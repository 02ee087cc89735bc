/*
 * Transformation writer that shows each formula as LaTeX and checks it by converting it back to
 * MathML, with a footnote about partial equivalence under the table.
 */
using System;
using com.belrabex.editor.services;
using com.belrabex.std;

namespace com.belrabex.editor.examples.actions {
	public class LatexExampleFile : TransformationExampleFile {
		public LatexExampleFile(string name, bool mathml) : base(name, mathml) {
		}

		public override void end() {
			base.end();
			sb.add("<div class=\"footnote\"><a name=\"asterisk\"><sup>(1)</sup> Partial equivalence due to expressiveness differences between MathML and LaTeX languages.</a></div>");
		}

		public override string serviceTransformation(string mathml) {
			PublicServicesInterface s = PublicServices.getInstance();
			try {
				return s.mathml2latex(mathml, false, null);
			} catch (ServicesException ex) {
				return "error: " + ex.Message;
			}
		}

		public override string serviceMathml(string latex) {
			PublicServicesInterface s = PublicServices.getInstance();
			try {
				return s.latex2mathml(latex, false, null);
			} catch (ServicesException ex) {
				return "error: " + ex.Message;
			}
		}

		/// <summary>
		/// Splits the LaTeX into lines of roughly chars characters, breaking only just before a
		/// backslash and ending each piece with &lt;br/&gt;. Trace for "\alpha+\beta" with chars 5:
		/// the last backslash at or before 5 is at 0, no progress, so it looks for the next one, at
		/// 7, giving "\alpha+"; the rest, "\beta", follows, so the result is
		/// "\alpha+&lt;br/&gt;\beta&lt;br/&gt;".
		/// </summary>
		public override string formatTransformation(string latex, int chars) {
			StringBuf b = new StringBuf();
			int i = 0;
			int j;
			while (i < latex.Length) {
				j = i + chars;
				if (j < latex.Length) {
					j = latex.LastIndexOf('\\', j);
					while (j > 0 && latex[j - 1] == '\\') j--;
				}
				if (j <= i) {
					j = i;
					while (j < latex.Length && latex[j] == '\\') j++;
					j = latex.IndexOf('\\', j);
				}
				// IndexOf gives -1 when no later backslash exists; the rest of the string then
				// becomes the last line.
				if (j > latex.Length || j == -1) j = latex.Length;
				b.add(latex.Substring(i, j - i));
				b.add("<br/>");
				i = j;
			}
			return b.ToString();
		}
	}

}
