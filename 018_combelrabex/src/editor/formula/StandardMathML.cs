/*
 * Rewrites MathML trees in place between the standard form and the formula form. Reading standard
 * MathML wraps the arguments of listed elements in mrow, splits msub, msup and msubsup into a base
 * followed by a sub, sup or subsup element, and keeps only the first element of semantics. Writing
 * reverses these steps and moves displaystyle onto mstyle wrappers. Before that, optimizeStyles
 * drops redundant displaystyle values. Each node is replaced at its index in the parent, so
 * callers pass that index along the recursion.
 */
using System;
using com.belrabex.std;

namespace com.belrabex.editor.formula {
	/**
	 * This class converts formula MathObjects into real MathML using the conversions defined in the specification. 
	 */
	public class StandardMathML {
		
		private const string ATT_DISPLAYSTYLE = "displaystyle";
		
		/// <summary>
		/// Element names with their argument counts, delimited by "@"; a count of 1 marks elements
		/// whose content is one row.
		/// </summary>
		const string numArgs = "@mrow@1@math@1@mfrac@2@msqrt@1@mroot@2@mstyle@2@merror@1@mpadded@1@mphantom@1@msub@2@msup@2@msubsup@3@munder@2@mover@2@munderover@3@mtd@1@";	
		const string msubs = "@msub@msup@msubsup@";
		const string subs = "@sub@sup@subsup@";
		const string tokens = "@mi@mn@mo@mtext@ms@mspace@";
			
		public StandardMathML() {}
		
		/********** STANDARD ************/
		
		/**
		 * Converts standard mathml to formula xml. Parameter n must be a mathml document.
		 */
		public Xml standardToFormula(Xml n) {
			standardToFormulaImpl(n, 0);
			return n;
		}
		
		/********** FORMULA ************/
		
		/**
		 * Converts formula xml into standard mathml doing the proper conversions when needed.
		 * Parameter n must be a mathml document.
		 */
		public Xml formulaToStandard(Xml n) {
			optimizeStyles(n, true);
			formulaToStandardImpl(n, 0);
			return n;
		}

		/**************** STANDARD TO FORMULA **********************/


		public void standardToFormulaImpl(Xml n, int pos) {
			// Children are converted first, so each node sees its already rewritten children.
			if ((n.nodeType == Xml.Element) || (n.nodeType == Xml.Document)) {
				Iterator<Xml> i = n.iterator();
				Xml m;
				int p = 0;
				while (i.hasNext()) standardToFormulaImpl(i.next(), p++);
				if (n.nodeType == Xml.Element) {
					Xml parent = n.parent();// can be null (if it's a document)
					i = n.elements();
					Xml m2;
					if (numArgs.IndexOf("@" + n.nodeName + "@1@") > 0) {
						// Wraps all content in one mrow when there are no elements or more than
						// one.
						if (!i.hasNext() || (i.hasNext() && i.next() != null && i.hasNext())) { 
							m2 = n.createElement("mrow");
							while ((m = n.firstChild()) != null) m2.addChild(m);
							n.addChild(m2);
						}
					}
					int j;
					if (numArgs.IndexOf("@" + n.nodeName + "@") > 0) {
						i = n.iterator();
						j = 0;
						while (i.hasNext()) {
							m = i.next();
							// Each element argument that is not an mrow gets its own mrow in the
							// same position.
							if ((m.nodeType == Xml.Element) && !m.nodeName.Equals("mrow")) {
								m2 = n.createElement("mrow");
								m2.addChild(m);
								n.insertChild(m2, j);
							}
							j++;
						}
					}
					Xml m3;
					// A base followed by msub, for example, becomes an mrow holding the base and a
					// sub element that carries the scripts and the original attributes.
					if (!(msubs.IndexOf("@" + n.nodeName + "@") == -1)) {
						m2 = n.createElement("mrow");
						m = n.firstChild();
						while (!(m.nodeType == Xml.Element)) {
							m2.addChild(m);
							m = n.firstChild();
						}
						m2.addChild(m);
						n.removeChild(m);
						m3 = n.createElement(n.nodeName.Substring(1));
						joinAttributes(m3, n);
						while ((m = n.firstChild()) != null) {
							m3.addChild(m);
						}
						m2.addChild(m3);
						parent.removeChild(n);
						parent.insertChild(m2, pos);
						n = m2;
					}
					if (n.nodeName.Equals("semantics")) {
						m2 = n.firstElement();
						n.removeChild(m2);
						parent.removeChild(n);
						parent.insertChild(m2, pos);
						n = m2;
					}
				}
			}
		}


		/**************** FORMULA TO STANDARD **********************/


		public void formulaToStandardImpl(Xml n, int pos) {
			if ((n.nodeType == Xml.Document) || (n.nodeType == Xml.Element)) {
				if (n.nodeType == Xml.Element) {
					string variant = n.get("mathvariant");
					string size = n.get("mathsize");
					// mathvariant and mathsize on a non-token element are pushed down to its
					// element children and removed from it.
					if (tokens.IndexOf(n.nodeName) == -1 && (variant != null || size != null)) {
						Iterator<Xml> it = n.iterator();
						while (it.hasNext()) {
							Xml child = it.next();
							if (child.nodeType == Xml.Element) {
								if (variant != null) child.set("mathvariant", variant);
								if (size != null) child.set("mathsize", size);
							}
						}
						n.remove("mathvariant");
						n.remove("mathsize");
					}
				}
				Iterator<Xml> i = n.iterator();
				int p = 0;
				while (i.hasNext()) formulaToStandardImpl(i.next(), p++);
				if (n.nodeType == Xml.Element) {
					Xml parent = n.parent();// can be null (if it's a document)
					// Single-argument elements are rebuilt with the contents of attribute-free
					// mrow children lifted into them.
					if (!(numArgs.IndexOf("@" + n.nodeName + "@1@") == -1)) {
						i = n.iterator();
						Xml o = n.createElement(n.nodeName);
						joinAttributes(o, n);
						Xml p2;
						while ((p2 = n.firstChild()) != null) {
							if ((p2.nodeType == Xml.Element) && p2.nodeName.Equals("mrow") && !p2.attributes().hasNext()) {
								n.removeChild(p2);
								Xml q;
								while ((q = p2.firstChild()) != null) o.addChild(q); 
							} else {
								o.addChild(p2);
							}
						}
						parent.removeChild(n);
						parent.insertChild(o, pos);
						n = o;
					}
					Iterator<Xml> i2;
					Xml m;
					Xml m2;
					Xml m3;
					int j;
					if (n.nodeName.Equals("mrow") && (n.firstElement() != null)) {
						i = n.iterator();
						j = 0;
						while (i.hasNext()) {
							m = i.next();
							// A sub, sup or subsup takes the nearest preceding element as its
							// base, or an empty mrow if there is none. Iteration restarts after
							// each replacement because the child list has changed.
							if (!(subs.IndexOf("@" + m.nodeName + "@") == -1)) {
								m2 = m.createElement("m" + m.nodeName);
								joinAttributes(m2, m);
								m3 = m.createElement("mrow");
								int at = j;
								i2 = n.iterator();
								for (int k = 0; k < j; k++) {
									Xml prev = i2.next();
									if (prev.nodeType == Xml.Element) { m3 = prev; at = j - 1; }
								}
								m2.addChild(m3);
								Xml sub;
								while ((sub = m.firstChild()) != null) m2.addChild(sub);
								n.removeChild(m);
								n.insertChild(m2, at);
								i = n.iterator();
								j = 0;
							} else {
								j++;
							}
						}
						i = n.elements();
						m = i.next();
						// An mrow left with one element is replaced by that element, which takes
						// any attributes it lacks.
						if (!i.hasNext()) {
							parent.removeChild(n);
							parent.insertChild(m, pos);
							joinAttributes(m, n);
							n = m;
						}
					}
					string ds = n.get(ATT_DISPLAYSTYLE);
					// displaystyle on any element other than mstyle moves to a new mstyle wrapper
					// at the same position.
					if (!n.nodeName.Equals("mstyle") && (ds != null)) {
						m = n.createElement("mstyle");
						m.set(ATT_DISPLAYSTYLE, ds);
						n.remove(ATT_DISPLAYSTYLE);
						m.addChild(n);
						parent.insertChild(m, pos);
						n = m;
					}
				}
			}
		}
		
		/// <summary>
		/// Removes a displaystyle value that equals the inherited one; mfrac children inherit
		/// false.
		/// </summary>
		private void optimizeStyles(Xml n, bool currentDisplayStyle) {
			string o = null;
			if ((n.nodeType == Xml.Document) || (n.nodeType == Xml.Element)) {
				bool val;
				if (n.nodeType == Xml.Element) {
					o = n.get(ATT_DISPLAYSTYLE);
					if (o != null) {
						val = o.Equals("true");
						if (currentDisplayStyle == val) n.remove(ATT_DISPLAYSTYLE); else currentDisplayStyle = val;
					}
					if (n.nodeName.Equals("mfrac")) currentDisplayStyle = false;
				}
				Iterator<Xml> i = n.iterator();
				while (i.hasNext()) {
					optimizeStyles(i.next(), currentDisplayStyle);
				}
				if (n.nodeType == Xml.Element) {
					i = n.elements();
					bool all;
					// For single-argument elements other than math, when at least two element
					// children share the same displaystyle and the parent has none or the same,
					// the value moves up to the parent.
					if (!(numArgs.IndexOf("@" + n.nodeName + "@1@") < 0) && i.hasNext() && ((o = i.next().get(ATT_DISPLAYSTYLE)) != null)) all = n.nodeName.Equals("math"); else all = true;
					if (!all) {
						bool b = (n.get(ATT_DISPLAYSTYLE) == null) || n.get(ATT_DISPLAYSTYLE).Equals(o);
						int count = 1;
						while (b && i.hasNext()) {
							b = o.Equals(i.next().get(ATT_DISPLAYSTYLE));
							count++;
						}
						if (b && (count >= 2)) {
							i = n.elements();
							while (i.hasNext()) {
								i.next().remove(ATT_DISPLAYSTYLE);
							}
							n.set(ATT_DISPLAYSTYLE, o);
						}
					}
				}
			}
		}
		
		/// <summary>
		/// Copies only the attributes that m does not already have.
		/// </summary>
		private void joinAttributes(Xml m, Xml n) {
			Iterator<string> i = n.attributes();
			while (i.hasNext()) {
				string s = i.next();
				if (m.get(s) == null) m.set(s, n.get(s));
			}
		}
		
	}
}
