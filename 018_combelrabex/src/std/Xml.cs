/*
 * Wraps a System.Xml node in a DOM-like API for navigation, attributes, child editing, node
 * creation and parsing. Every call that returns nodes builds new wrappers, so two wrappers of one
 * node match only through equals. createElement, createPCData and createCData take the owning
 * document, so the nodes they make can be attached with addChild or insertChild. parse and
 * createDocument give a document-level starting point.
 */
using System;
using System.Xml;
using System.Collections.Generic;
using com.belrabex.std;

namespace com.belrabex.std
{
	public class Xml {
		/// <summary>
		/// Compared with nodeType, which holds the node's XmlNodeType number.
		/// </summary>
		public static int Element = 1;
		public static int PCData = 3;
		public static int CData = 4;
		public static int Comment = 8;
		public static int DocType = 10;
		public static int Prolog = 7;
		public static int Document = 9;

		private Object _xmlNodeObj;
		public XmlNode XmlNodeObj {
			get {return (XmlNode) _xmlNodeObj; }
			set {_xmlNodeObj = value;}
		}

        /// <summary>
        /// Name and type are copied from the node in the constructor.
        /// </summary>
        public string nodeName;
		public int nodeType;

		public Xml (XmlNode node) {
			_xmlNodeObj = node;
            nodeName = node.Name;
            nodeType = (int)node.NodeType;
		}

		/// <summary>
		/// Wraps every child node, text, comments and preserved whitespace included, into a list
		/// taken at call time, so later edits do not change what it yields.
		/// </summary>
		public Iterator<Xml> iterator () {
			List<Xml> res = new List<Xml>();
			for (int i = 0; i < XmlNodeObj.ChildNodes.Count; i++)
				res.Add(new Xml(XmlNodeObj.ChildNodes[i]));
			return new Iterator<Xml>(res.GetEnumerator());
		}
		
		/// <summary>
		/// Element children only, taken as a snapshot like iterator.
		/// </summary>
		public Iterator<Xml> elements () {
			Array<Xml> res = new Array<Xml>();
			for(XmlNode node = ((XmlNode)_xmlNodeObj).FirstChild; node != null; node=node.NextSibling) {
				if(node.NodeType == XmlNodeType.Element) 
					res.push(new Xml(node));
			}
			return res.iterator();
		}

		/// <summary>
		/// Empty when the node has no attribute collection, as for text nodes.
		/// </summary>
		public Iterator<string> attributes () {
			List<string> res = new List<string>();
			if(XmlNodeObj != null) {
				if (XmlNodeObj.Attributes != null) {
					for (int i = 0; i < XmlNodeObj.Attributes.Count; i++)
						res.Add(XmlNodeObj.Attributes[i].Name);
				}
			}
			return new Iterator<string>(res.GetEnumerator());
		}

		public String get (String attributeName) {
			if(XmlNodeObj.Attributes[attributeName] == null)
				return null;
			return XmlNodeObj.Attributes[attributeName].Value;
		}

		public void remove (String attributeName) {
			XmlNodeObj.Attributes.RemoveNamedItem(attributeName);
		}

		public void set (String attributeName, String attributeValue) {
			// Creates the attribute in the owner document when it is missing, so the value line
			// below works for new and existing names.
			if(XmlNodeObj.Attributes[attributeName] == null)
				XmlNodeObj.Attributes.Append(XmlNodeObj.OwnerDocument.CreateAttribute(attributeName));
			XmlNodeObj.Attributes[attributeName].Value = attributeValue;
		}

		public String toString () {
			return XmlNodeObj.OuterXml;
		}

		public override string ToString () {
			return toString ();
		}

		public Xml parent () {
			XmlNode parent = XmlNodeObj.ParentNode;
			if(parent == null)
				return null;
			return new Xml (parent);
		}

		public void addChild (Xml x) {
			// The child must come from the same XmlDocument; a node from createElementS has its
			// own document and throws when appended elsewhere.
			XmlNodeObj.AppendChild (x.XmlNodeObj);
		}

		// Reference can be node.removeChild(node)
		public bool removeChild (Xml x) {
			// A node that is not a child returns false and nothing changes; x must have a parent,
			// since parent() returns null otherwise.
			bool res = x.parent().equals (this);
			if(res)
				XmlNodeObj.RemoveChild (x.XmlNodeObj);
			return res;
		}

		public void insertChild (Xml x, int pos) {
			// Inserts before the child at pos, so pos 1 goes between two existing children; at or
			// past the end the reference is null and the node is appended.
			XmlNodeObj.InsertBefore (x.XmlNodeObj, XmlNodeObj.ChildNodes[pos]);
		}

		public static Xml createElementS (String name) {
			// Each call makes a new XmlDocument to own the element.
			return new Xml (new XmlDocument().CreateElement(name));
		}

		public Xml createElement (String name) {
			XmlDocument d;
			// A document's own OwnerDocument is null, so a document node is used directly.
			if (XmlNodeObj.NodeType == XmlNodeType.Document)
				d = (XmlDocument) _xmlNodeObj;
			else 
				d = XmlNodeObj.OwnerDocument ;
			XmlElement n = d.CreateElement (name);
			return new Xml (n);
		}

		public Xml createPCData (String text) {
			XmlDocument d;
			if (XmlNodeObj.NodeType == XmlNodeType.Document)
				d = (XmlDocument) _xmlNodeObj;
			else 
				d = XmlNodeObj.OwnerDocument ;
			XmlText t = d.CreateTextNode (text);
			return new Xml (t);
		}

		public Xml createCData (String text) {
			XmlDocument d;
			if (XmlNodeObj.NodeType == XmlNodeType.Document)
				d = (XmlDocument) _xmlNodeObj;
			else 
				d = XmlNodeObj.OwnerDocument ;
			XmlCDataSection t = d.CreateCDataSection (text);
			return new Xml (t);
		}

        public static Xml Parse(string xml)
        {
            return parse(xml);
        }
		public static Xml parse (String xml) {
			XmlDocument d = new XmlDocument();
            // With no resolver, external resources such as DTDs are not fetched; preserved
            // whitespace appears as text children.
            d.XmlResolver = null;
            d.PreserveWhitespace = true;
			d.LoadXml(xml);
			return new Xml (d);
		}

		public static Xml createDocument () {
			return new Xml (new XmlDocument ());
		}

		public String getNodeValue () {
			return XmlNodeObj.Value;
		}

		public bool equals (Object o) {
			// XmlNode uses reference equality, so this is true only for wrappers of the same node
			// instance.
			return (o is Xml && ((Xml) o)._xmlNodeObj.Equals(_xmlNodeObj));
		}
		
		public Xml firstChild () {
			if (XmlNodeObj.FirstChild == null) {
				return null;
			} else {
				return new Xml(XmlNodeObj.FirstChild);
			}
		}
		
		public Xml firstElement () {
			// Skips leading text or comments and returns null when no element child exists.
			XmlNodeList nodes = XmlNodeObj.ChildNodes;
			for (int i = 0; i < nodes.Count; i++) {
				if (nodes[i].NodeType == XmlNodeType.Element) {
					return new Xml(nodes[i]);
				}
			}
			return null;
		}
	}
}

namespace com.belrabex.std {
	/// <summary>
	/// Iterator over all child nodes of an Xml, built from Xml.iterator(); its hasNext and next
	/// simply call the base ones.
	/// </summary>
	class XmlIterator : Iterator<Xml> {
		private XmlDocument _xmlDocument = null;
		private System.Collections.IEnumerator _enumerator = null;

		public XmlIterator(Xml xml) : base(xml.iterator()) {
            
		}
		
		public new bool hasNext() {
			return base.hasNext();
		}
		
		public new Xml next() {
			return base.next();
		}
		
		public void remove() {
			_xmlDocument.DocumentElement.RemoveChild((XmlNode)_enumerator.Current);
		}
	}
}
