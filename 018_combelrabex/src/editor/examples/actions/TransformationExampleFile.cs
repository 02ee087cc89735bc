/*
 * Base for writers that add a column with a text form of each formula. renderMathml renders the
 * PNG, converts the MathML to text and back through the subclass hooks, and adds a footnote link
 * when the round trip differs from the input after normalization.
 */
using System;
using com.belrabex.editor.services;
using com.belrabex.std;
using com.belrabex.system;
using com.belrabex.util.xml;
namespace com.belrabex.editor.examples.actions {
	public abstract class TransformationExampleFile : PngExampleFile {
		public abstract string serviceTransformation(string mathml);
		public abstract string serviceMathml(string transformation);
		public TransformationExampleFile(string name, bool mathml) : base(name, mathml) {
		}

		public override void renderMathml(string m, string p) {
			string fileName = saveServiceImage(m);
			string transformation = serviceTransformation(m);
			string result = serviceMathml(transformation);
			sb.add("<tr>");
			sb.add("<td class=\"src\">");
			// 40 is the column width handed to formatTransformation; the base ignores it and
			// LatexExampleFile uses it.
			sb.add(formatTransformation(transformation, 40));
			if (!normalizeMathML(result).Equals(normalizeMathML(m))) {
				sb.add("<a href=\"#asterisk\"><sup>(1)</sup></a>");
			}
			sb.add("</td>");
			sb.add("<td class=\"src\">");
			if (withMathml) sb.add(p); else sb.add("&lt;math ...");
			sb.add("</td>");
			sb.add("<td class=\"img\">");
			sb.add("<img src=\"images/" + fileName + "\"/>");
			sb.add("</td>");
			sb.add("</tr>");
		}

		public virtual string formatTransformation(string transformation, int cols) {
			return transformation;
		}

		/// <summary>
		/// Normalizes so that differences in layout do not count: it drops the namespace from the
		/// math tag, turns self-closing tags into pairs (&lt;mi/&gt; becomes
		/// &lt;mi&gt;&lt;/mi&gt;), removes whitespace before "&gt;" after a quote and between tags,
		/// trims, filters entities, and maps &amp;#39; and &amp;#42; to ' and *.
		/// </summary>
		private string normalizeMathML(string m) {
			m = new EReg("<math\\s+xmlns\\s*=\\s*\"http://www.w3.org/1998/Math/MathML\"\\s*").replace(m, "<math");
			m = new EReg("<((\\w+)([^>]*))/>").replace(m, "<$1></$2>");
			m = new EReg("\"\\s+>").replace(m, "\">");
			m = new EReg(">\\s+<").replace(m, "><");
			m = m.Trim();
			m = WXmlUtils.filterMathMLEntities(m);
			m = new EReg("&#39;").replace(m, "'");
			m = new EReg("&#42;").replace(m, "*");
			return m;
		}
	}

}
