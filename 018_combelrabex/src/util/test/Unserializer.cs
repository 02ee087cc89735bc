/*
 * Builds an object graph from XML by reflection. Each element name is looked up in a tag-to-Type
 * map, an instance is created by type name with its parameterless constructor, and nested content
 * and attributes are handed to methods found by name. unserialize starts at the first element of
 * the document, and from there loadElement and addChildren call each other to recurse. An optional
 * context object is passed to every built object that has a setContext method.
 */
using System;

namespace com.belrabex.util.test {
	public class Unserializer {
		private com.belrabex.std.Hash<System.Type> classes;
		private System.Object context;
		public Unserializer(com.belrabex.std.Hash<System.Type> classes) : base() {
			this.classes = classes;
		}
		/// <summary>
		/// Ignores anything before the first element and every element after it; returns null when
		/// there is no element.
		/// </summary>
		public virtual System.Object unserialize(com.belrabex.std.Xml xml) {
			com.belrabex.std.Iterator<com.belrabex.std.Xml> iterator = xml.elements();
			while(iterator.hasNext()) {
				com.belrabex.std.Xml child = iterator.next();
				if(child.nodeType == com.belrabex.std.Xml.Element) {
					return loadElement(child);
				}
			}
			return null;
		}
		/// <summary>
		/// Children are handled first, then attributes, then the context. If the element has
		/// element children, only those are processed and any text between them is dropped;
		/// otherwise every child node, such as text, is processed.
		/// </summary>
		public virtual System.Object loadElement(com.belrabex.std.Xml xml) {
			System.String name = xml.nodeName;
			System.Type cls = classes.get(name);
			System.Object obj = cls.Assembly.CreateInstance(cls.FullName);
			com.belrabex.std.Iterator<com.belrabex.std.Xml> iterator = xml.elements();
			if(iterator.hasNext()) {
				while(iterator.hasNext()) {
					com.belrabex.std.Xml child = iterator.next();
					addChildren(obj, child);
				}
			} else {
				iterator = xml.iterator();
				while(iterator.hasNext()) {
					com.belrabex.std.Xml child = iterator.next();
					addChildren(obj, child);
				}
			}
			// Each attribute calls a one-argument setter named after it, e.g. attribute "file"
			// calls setFile with its string value. A missing setter raises an error.
			com.belrabex.std.Iterator<System.String> att = xml.attributes();
			while(att.hasNext()) {
				System.String a = att.next();
				System.String m = "set" + (System.Object) uppercase(a);
				System.Object meth = com.belrabex.std.Reflect.field(obj, m);
				if(meth == null) {
					throw new com.belrabex.std.Error("Missing method " + (System.Object) m);
				}
				com.belrabex.std.Array<System.Object> p = new com.belrabex.std.Array<System.Object>();
				p.push(xml.get(a));
				com.belrabex.std.Reflect.callMethod(obj, meth, p);
			}
			if(context != null) {
				System.Object meth = com.belrabex.std.Reflect.field(obj, "setContext");
				if(meth != null) {
					com.belrabex.std.Array<System.Object> p = new com.belrabex.std.Array<System.Object>();
					p.push(context);
					com.belrabex.std.Reflect.callMethod(obj, meth, p);
				}
			}
			return obj;
		}
		/// <summary>
		/// A registered tag is built into an object and passed to addName, or to addObject when
		/// addName is missing. An unregistered tag passes its inner content as a string to addName,
		/// or, without that method, the whole node as markup to setValue. If no method fits, an
		/// error is raised.
		/// </summary>
		public virtual void addChildren(System.Object obj, com.belrabex.std.Xml xml) {
			System.String name = xml.nodeName;
			System.Type cls = classes.get(name);
			bool assigned = false;
			if(cls != null) {
				System.Object child = loadElement(xml);
				com.belrabex.std.Array<System.Object> p = new com.belrabex.std.Array<System.Object>();
				p.push(child);
				System.Object meth = com.belrabex.std.Reflect.field(obj, "add" + (System.Object) uppercase(name));
				if(meth != null) {
					com.belrabex.std.Reflect.callMethod(obj, meth, p);
					assigned = true;
				} else {
					meth = com.belrabex.std.Reflect.field(obj, "addObject");
					if(meth != null) {
						com.belrabex.std.Reflect.callMethod(obj, meth, p);
						assigned = true;
					}
				}
			} else {
				System.Object meth = com.belrabex.std.Reflect.field(obj, "add" + (System.Object) uppercase(name));
				if(meth != null) {
					System.String str = childrenToString(xml);
					com.belrabex.std.Array<System.Object> p = new com.belrabex.std.Array<System.Object>();
					p.push(str);
					com.belrabex.std.Reflect.callMethod(obj, meth, p);
					assigned = true;
				} else {
					meth = com.belrabex.std.Reflect.field(obj, "setValue");
					if(meth != null) {
						System.String str = xmlToString(xml);
						com.belrabex.std.Array<System.Object> p = new com.belrabex.std.Array<System.Object>();
						p.push(str);
						com.belrabex.std.Reflect.callMethod(obj, meth, p);
						assigned = true;
					}
				}
			}
			if(!assigned) {
				throw new com.belrabex.std.Error("Impossitble to set element with name: " + (System.Object) name);
			}
		}
		/// <summary>
		/// Capitalizes only the first character: "file" becomes "File". An empty string throws,
		/// because Substring(0,1) needs one character.
		/// </summary>
		public virtual System.String uppercase(System.String str) {
			return str.Substring(0,1).ToUpper() + str.Substring(1);
		}
		/// <summary>
		/// When there are no child elements it returns only the first child's value, so later text
		/// nodes are not included. Otherwise it joins the markup of every child node.
		/// </summary>
		private System.String childrenToString(com.belrabex.std.Xml xml) {
			if(xml.firstChild() == null) return "";
			if(xml.firstElement() == null) {
				return xml.firstChild().getNodeValue();
			} else {
				com.belrabex.std.StringBuf sb = new com.belrabex.std.StringBuf();
				com.belrabex.std.Iterator<com.belrabex.std.Xml> iterator = xml.iterator();
				while(iterator.hasNext()) {
					sb.add(iterator.next().ToString());
				}
				return sb.ToString();
			}
		}
		/// <summary>
		/// Elements and documents keep their markup; other nodes give just their value.
		/// </summary>
		private System.String xmlToString(com.belrabex.std.Xml xml) {
			if(xml.nodeType == com.belrabex.std.Xml.Document || xml.nodeType == com.belrabex.std.Xml.Element) {
				return xml.ToString();
			} else {
				return xml.getNodeValue();
			}
		}
		public virtual void setContext(System.Object c) {
			context = c;
		}

	}
}
