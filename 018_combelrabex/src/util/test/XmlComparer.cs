/*
 * Compares two parsed XML trees and builds, alongside, a merged tree that marks where they differ.
 * compare resets the equal flag and creates a fresh document, then compareImpl walks both trees,
 * matching child lists in order and attributes by name. Anything present on one side only, and
 * attributes whose values differ, is copied into the merged tree with a "left:" or "right:" prefix
 * and clears equal. getXml and detail read the merged tree kept from the latest compare, so
 * compare must run first. detail renders that tree as HTML, with left parts in green and right
 * parts in red.
 */
using System;

namespace com.belrabex.util.test {
	public class XmlComparer {
		public XmlComparer() : base() {
		}
		/// <summary>
		/// Set to true by compare and cleared by any difference found during the walk.
		/// </summary>
		private bool equal;
		private com.belrabex.std.Xml xml;
		/// <summary>
		/// Owner document for every node the merged tree creates; compareImpl uses it directly as
		/// the result for a document node.
		/// </summary>
		private com.belrabex.std.Xml doc;
	
		public virtual bool compare(com.belrabex.std.Xml xml1, com.belrabex.std.Xml xml2) {
			equal = true;
			doc = com.belrabex.std.Xml.createDocument();
			this.xml = compareImpl(xml1, xml2);
			return equal;
		}
	
		public virtual com.belrabex.std.Xml getXml() {
			return this.xml;
		}
	
		/// <summary>
		/// Returns null when the node types, element names or text differ; the caller takes that as a mismatch at
		/// this spot.
		/// </summary>
		public virtual com.belrabex.std.Xml compareImpl(com.belrabex.std.Xml xml1, com.belrabex.std.Xml xml2) {
			if(!(xml1.nodeType == xml2.nodeType)) return null;
			if(xml1.nodeType == com.belrabex.std.Xml.Element && !xml1.nodeName.Equals(xml2.nodeName)) return null;
			if(xml1.nodeType == com.belrabex.std.Xml.PCData) {
				if(xml1.getNodeValue().Equals(xml2.getNodeValue())) {
					return cloneXml("", xml1);
				} else {
					return null;
				}
			}
			// Elements and documents reach this point: children are compared first, then
			// attributes are added to the same result node.
			com.belrabex.std.Xml result;
			if(xml1.nodeType == com.belrabex.std.Xml.Document) result = doc; else {
				result = doc.createElement(xml1.nodeName);
	
			}
			com.belrabex.std.Array<com.belrabex.std.Xml> chl1 = simplify(xml1);
			com.belrabex.std.Array<com.belrabex.std.Xml> chl2 = simplify(xml2);
			compareChildren(result, chl1, chl2);
			compareAttributes(result, xml1, xml2);
			return result;
		}
	
		/// <summary>
		/// Pairs children by position until the first pair compareImpl rejects. From there every
		/// remaining child on each side is copied with its prefix, even ones that would have
		/// matched. Example: [a,b,c] against [a,x,c] keeps a, then writes left:b, left:c, right:x,
		/// right:c. Elements with the same name always pair up, and their inner differences are
		/// marked inside them.
		/// </summary>
		public virtual void compareChildren(com.belrabex.std.Xml xml, com.belrabex.std.Array<com.belrabex.std.Xml> a1, com.belrabex.std.Array<com.belrabex.std.Xml> a2) {
			int n1 = a1.Length;
			int n2 = a2.Length;
			int i = 0;
			int j = 0;
			com.belrabex.std.Xml result;
			if(i < n1 && j < n2) {
				do {
					result = compareImpl(a1[i], a2[j]);
					if(result != null) {
						xml.addChild(result);
						i++;
						j++;
					}
				}
				while(i < n1 && j < n2 && result != null);
			}
			while(i < n1) {
				result = cloneXml("left:", a1[i]);
				xml.addChild(result);
				i++;
				equal = false;
			}
			while(j < n2) {
				result = cloneXml("right:", a2[j]);
				xml.addChild(result);
				j++;
				equal = false;
			}
		}
	
		/// <summary>
		/// Attributes in both nodes with equal values are copied plain; differing values produce
		/// left:name and right:name; names found on one side only get that side's prefix. The
		/// second loop looks only for names missing from the first node.
		/// </summary>
		public virtual void compareAttributes(com.belrabex.std.Xml xml, com.belrabex.std.Xml xml1, com.belrabex.std.Xml xml2) {
			System.String[] att1 = getAttributes(xml1);
			System.String[] att2 = getAttributes(xml2);
			for(int i = 0; i < att1.Length; i++) {
				bool found = false;
				System.String v1 = xml1.get(att1[i]);
				for(int j = 0; j < att2.Length; j++) {
					if(att1[i].Equals(att2[j])) {
						found = true;
						System.String v2 = xml2.get(att2[j]);
						if(v1.Equals(v2)) {
							xml.set(att1[i], v1);
						} else {
							equal = false;
							xml.set("left:" + att1[i], v1);
							xml.set("right:" + att2[j], v2);
						}
					}
				}
				if(!found) {
					equal = false;
					xml.set("left:" + att1[i], v1);
				}
			}
			for(int j = 0; j < att2.Length; j++) {
				bool found = false;
				for(int i = 0; i < att1.Length; i++) {
					if(att1[i].Equals(att2[j])) {
						found = true;
					}
				}
				if(!found) {
					equal = false;
					xml.set("right:" + att2[j], xml2.get(att2[j]));
				}
			}
		}
	
		/**
		* A simplified version of children. It contains the Elements and the
		* PCData; when there are child Elements, only PCData that contains some
		* char different from white space, trimmed.
		*/
		public virtual com.belrabex.std.Array<com.belrabex.std.Xml> simplify(com.belrabex.std.Xml xml) {
			com.belrabex.std.Array<com.belrabex.std.Xml> v = new com.belrabex.std.Array<com.belrabex.std.Xml>();
			bool inner = false;
			com.belrabex.std.Iterator<com.belrabex.std.Xml> iterator = xml.elements();
			inner = iterator.hasNext();
			iterator = xml.iterator();
			while(iterator.hasNext()) {
				com.belrabex.std.Xml child = iterator.next();
				if(child.nodeType == com.belrabex.std.Xml.Element) {
					v.push(child);
				}
				if(child.nodeType == com.belrabex.std.Xml.PCData) {
					System.String str = child.getNodeValue();
					// Example: <a> <b/> x </a> gives [b, "x"], while <a> x </a> keeps " x "
					// unchanged because it has no child elements.
					if(inner) {
						if(str.Trim().Length > 0) {
							v.push(xml.createPCData(str.Trim()));
						}
					} else {
						v.push(child);
					}
				}
			}
			return v;
		}
	
		/// <summary>
		/// Counts the attributes in one pass and fills the array in a second, since the iterator
		/// gives no size.
		/// </summary>
		private System.String[] getAttributes(com.belrabex.std.Xml xml) {
			com.belrabex.std.Iterator<System.String> iterator = xml.attributes();
			int n = 0;
			while(iterator.hasNext()) {
				iterator.next();
				n++;
			}
			System.String[] v = new System.String[n];
			iterator = xml.attributes();
			n = 0;
			while(iterator.hasNext()) {
				v[n++] = iterator.next();
			}
			return v;
		}
	
		/// <summary>
		/// Deep-copies a node into doc, prefixing element and attribute names with ns. Text under a
		/// non-empty prefix is wrapped in an element named ns+"TEXT" so it can be coloured; display
		/// prints such wrappers without tags. Other node kinds give null.
		/// </summary>
		public virtual com.belrabex.std.Xml cloneXml(System.String ns, com.belrabex.std.Xml xml) {
			com.belrabex.std.Xml result;
			if(xml.nodeType == com.belrabex.std.Xml.Element || xml.nodeType == com.belrabex.std.Xml.Document) {
				if(xml.nodeType == com.belrabex.std.Xml.Element) result = doc.createElement(ns + xml.nodeName); else result = com.belrabex.std.Xml.createDocument();
				com.belrabex.std.Iterator<com.belrabex.std.Xml> iterator = xml.iterator();
				while(iterator.hasNext()) {
					com.belrabex.std.Xml child = iterator.next();
					result.addChild(cloneXml(ns, child));
				}
				com.belrabex.std.Iterator<System.String> iatt = xml.attributes();
				while(iatt.hasNext()) {
					System.String nm = iatt.next();
					result.set(ns + nm, xml.get(nm));
				}
				return result;
			} else if(xml.nodeType == com.belrabex.std.Xml.PCData) {
				com.belrabex.std.Xml pc = doc.createPCData(xml.getNodeValue());
				if(ns.Length > 0) {
					result = doc.createElement(ns + "TEXT");
					result.addChild(pc);
					return result;
				} else return pc;
			} else return null;
		}
	
		/// <summary>
		/// Uses the merged tree from the latest compare; left and right are the captions printed
		/// above it.
		/// </summary>
		public virtual System.String detail(System.String left, System.String right) {
			System.String html = "<font color='green'>" + left + "</font><br/>";
			html += "<font color='red'>" + right + "</font><br/>";
			return html + display(xml);
		}
	
		/// <summary>
		/// Tags are escaped so the browser shows the markup as text. An element's prefix colours
		/// its whole subtree, while an attribute's prefix colours only that attribute.
		/// </summary>
		private System.String display(com.belrabex.std.Xml xml) {
			if(xml.nodeType == com.belrabex.std.Xml.Document) {
				System.String str = "";
				com.belrabex.std.Iterator<com.belrabex.std.Xml> _g = xml.iterator();
				while(_g.hasNext()) {
					com.belrabex.std.Xml ch = _g.next();
					str += display(ch);
				}
				return str;
			} else if(xml.nodeType == com.belrabex.std.Xml.Element) {
				System.String name = xml.nodeName;
				System.String s1 = "";
				System.String s2 = "";
				if(name.StartsWith("left:")) {
					name = name.Substring(5);
					s1 = "<font color='green'>";
					s2 = "</font>";
				}
				if(name.StartsWith("right:")) {
					name = name.Substring(6);
					s1 = "<font color='red'>";
					s2 = "</font>";
				}
				System.String str = s1;
				if(!name.Equals("TEXT")) {
					str += "&lt" + name;
					com.belrabex.std.Iterator<System.String> itr = xml.attributes();
					while(itr.hasNext()) {
						System.String att0 = itr.next();
						System.String att = att0;
						if(att0.StartsWith("right:")) {
							str += "<font color='red'>";
							att = att0.Substring(6);
						}
						if(att0.StartsWith("left:")) {
							str += "<font color='green'>";
							att = att0.Substring(5);
						}
						str += " " + att + "=\"" + xml.get(att0) + "\"";
						if(att0.StartsWith("right:")) {
							str += "</font>";
						}
						if(att0.StartsWith("left:")) {
							str += "</font>";
						}
	
	
					}
					str += ">";
				}
				com.belrabex.std.Iterator<com.belrabex.std.Xml> _g = xml.iterator();
				while(_g.hasNext()) {
					com.belrabex.std.Xml ch = _g.next();
					str += display(ch);
				}
				if(!name.Equals("TEXT")) {
					str += "&lt/" + name + ">";
				}
				return str + s2;
			} else if(xml.nodeType == com.belrabex.std.Xml.PCData) {
				return xml.getNodeValue();
			} else return "";
		}
	
	}
}
