/*
 * Turns an XML string into HTML that shows the markup as readable, indented text. process walks
 * the tree and puts each element that follows another element on a new line with indentation. It
 * writes through appendXml, which escapes '<' and forces a line break once more than 60 characters
 * have been counted since the last break. The counters last and current are kept in fields, and
 * toHtml does not reset them.
 */
using System;

namespace com.belrabex.util.xml {
	public class PrettyMathml {
		public PrettyMathml() {
		}
		private bool previousElement;
		private int indent;
		private int last = 0;
		private int current = 0;
	
		public virtual System.String toHtml(System.String src) {
			com.belrabex.std.Xml xml = com.belrabex.util.xml.WXmlUtils.parseXML(src);
			com.belrabex.std.StringBuf sb = new com.belrabex.std.StringBuf();
			previousElement = false;
			indent = 0;
			process(xml, sb);
			return sb.ToString();
		}
	
		public virtual void process(com.belrabex.std.Xml xml, com.belrabex.std.StringBuf sb) {
			if(xml.nodeType == com.belrabex.std.Xml.Document) {
				com.belrabex.std.Iterator<com.belrabex.std.Xml> iterator = xml.elements();
				while(iterator.hasNext()) {
					com.belrabex.std.Xml child = iterator.next();
					process(child, sb);
				}
			} else if(xml.nodeType == com.belrabex.std.Xml.Element) {
				com.belrabex.std.Iterator<com.belrabex.std.Xml> iterator = xml.iterator();
				if(previousElement) {
					newLine(sb);
					// Indentation is capped at 10 levels, and each level adds 3 to current.
					// Example: an element nested under 12 elements gets 10 indent spans.
					for(int i = 0; i < System.Math.Min(indent, 10); i++) {
						current += 3;
						sb.add("<span class=\"indent-space\">&nbsp;</span>");
					}
				}
				appendXml(sb, "<" + xml.nodeName);
				com.belrabex.std.Iterator<System.String> satt = xml.attributes();
				while(satt.hasNext()) {
					System.String att = satt.next();
					sb.add(" ");
					// Attributes whose names start with "right:" are wrapped in a span of class
					// right.
					if(att.StartsWith("right:")) {
						sb.add("<span class='right'>");
					}
					appendXml(sb, att);
					sb.add("=\"");
					appendXml(sb, xml.get(att));
					sb.add("\"");
					if(att.StartsWith("right:")) {
						sb.add("</span>");
					}
				}
				appendXml(sb, ">");
				indent++;
				previousElement = true;
				while(iterator.hasNext()) {
					com.belrabex.std.Xml child = iterator.next();
					process(child, sb);
				}
				appendXml(sb, "</" + xml.nodeName + ">");
				indent--;
				previousElement = true;
			} else if(xml.nodeType == com.belrabex.std.Xml.PCData) {
				System.String str = xml.getNodeValue();
				// Whitespace-only text is skipped and leaves previousElement unchanged, so the
				// next element still starts a new line.
				if(str.Trim().Length > 0) {
					appendXml(sb, str);
					previousElement = false;
				}
			}
		}
	
		private void appendXml(com.belrabex.std.StringBuf sb, System.String str) {
			current += str.Length;
			// The check runs before writing, so the break lands in front of str. Example: with
			// last 0 and current 55, a 10-character string makes current 65 and starts a new line
			// first.
			if(current - last > 60) newLine(sb);
			int j = str.Length;
			for(int i = 0; i < j; i++) {
				int ch = str[i];
				// Only '<' (code 60) is escaped; every other character is copied as it is.
				if(ch == 60) sb.add("&lt;"); else sb.addChar(ch);
			}
		}
		public virtual void newLine(com.belrabex.std.StringBuf sb) {
			last = current;
			sb.add("<br />");
		}
	
	}
}
