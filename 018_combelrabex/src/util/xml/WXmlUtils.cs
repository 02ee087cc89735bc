// XML helpers over std.Xml: parse, serialize, element lists, attributes, content and entity handling.
using com.belrabex.std;

namespace com.belrabex.util.xml {
	public class WXmlUtils {
		/// <summary>MathML entity names that HTML does not know, with their code points.</summary>
		private static string[] MATHML_ENTITIES = {
			"ApplyFunction", "8289", "InvisibleTimes", "8290", "InvisibleComma", "8291", "PlusMinus", "177",
			"ThinSpace", "8201", "NegativeThinSpace", "8203", "Integral", "8747", "Sum", "8721", "Product", "8719",
			"PartialD", "8706", "DifferentialD", "8518", "ExponentialE", "8519", "ImaginaryI", "8520", "infin", "8734"
		};

		/// <summary>Returns the document node; its first child is the root element.</summary>
		public static Xml parseXML(string xml) {
			return Xml.parse(xml);
		}

		public static string serializeXML(Xml xml) {
			return xml.XmlNodeObj.OuterXml;
		}

		public static Array<Xml> getElements(Xml xml) {
			Array<Xml> res = new Array<Xml>();
			Iterator<Xml> it = xml.elements();
			while (it.hasNext()) res.push(it.next());
			return res;
		}

		public static Array<Xml> getElementsByTagName(Iterator<Xml> it, string name) {
			Array<Xml> res = new Array<Xml>();
			while (it.hasNext()) {
				Xml x = it.next();
				if (x.nodeType == Xml.Element && x.nodeName.Equals(name)) res.push(x);
			}
			return res;
		}

		public static string getAttribute(Xml xml, string name) {
			return xml.get(name);
		}

		/// <summary>The element's inner markup, still escaped.</summary>
		public static string getElementContent(Xml xml) {
			return xml.XmlNodeObj.InnerXml;
		}

		public static Xml createPCData(Xml parent, string text) {
			return parent.createPCData(text);
		}

		/// <summary>Resolves character references and HTML entities, such as "&amp;lt;" or "&amp;#8721;".</summary>
		public static string htmlUnescape(string s) {
			return System.Net.WebUtility.HtmlDecode(s);
		}

		/// <summary>Writes named entities other than the five of XML as numeric references, so the text parses as XML.</summary>
		public static string filterMathMLEntities(string s) {
			return System.Text.RegularExpressions.Regex.Replace(s, "&([A-Za-z][A-Za-z0-9]*);", delegate (System.Text.RegularExpressions.Match m) {
				string name = m.Groups[1].Value;
				if (name == "lt" || name == "gt" || name == "amp" || name == "quot" || name == "apos") return m.Value;
				for (int i = 0; i < MATHML_ENTITIES.Length; i += 2)
					if (MATHML_ENTITIES[i] == name) return "&#" + MATHML_ENTITIES[i + 1] + ";";
				string d = System.Net.WebUtility.HtmlDecode(m.Value);
				return d == m.Value ? d : "&#" + char.ConvertToUtf32(d, 0) + ";";
			});
		}
	}
}
