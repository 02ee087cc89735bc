/*
 * Converts formula boxes to and from XML and also reports tag and property data about them. Each
 * box's onSerialize calls the same exchange and tag methods, and the current mode decides what
 * those calls do. In INIT_MODE, each tag is recorded in the static tag2Box table against a
 * prototype box. In WRITE_MODE, elements and attributes are built under the current node. In
 * READ_MODE, a cursor walks the elements and new boxes are cloned from the prototypes, so the INIT
 * pass must run first for every box type that may be read. Style inheritance is tracked with a
 * stack that begin and end tag calls push and pop in pairs.
 */
using System;
using com.belrabex.std;
using com.belrabex.util.xml;
using com.belrabex.editor.formula.box;
using com.belrabex.util.css;
using com.belrabex.common;

namespace com.belrabex.editor.formula {
	public class Serializer {

		public const int INIT_MODE = 0;
		public const int WRITE_MODE = 1;
		public const int READ_MODE = 2;
		public const int DEFAULT_READ_MODE = 3;
		public const int INIT_READ_MODE = 4;
		public const int INIT_WRITE_MODE = 5;
		public const int GET_TAG_MODE = 6;
		public const int GET_BOX_INFO = 7;
		
		
		/// <summary>
		/// Shared by every Serializer instance, so tags registered by one instance are found by all
		/// others.
		/// </summary>
		public static Hash<AbstractBox> tag2Box = new Hash<AbstractBox>();
		public int mode;
		
		/// <summary>
		/// Cursor state: the node being written or read, its element children and the index of the
		/// next unread one.
		/// </summary>
		private Xml current;
		private int currentPos;
		private Array<Xml> currentList;
		private string beginTagQName;
		private bool isTopBox;
		
		/// <summary>
		/// Parent cursors saved by pushNext and restored by popCurrent in last-in, first-out order.
		/// </summary>
		private ArrayInt stackCurrentPos;
		private Array<Array<Xml>> stackCurrentList;
		
		/// <summary>
		/// Previous inherited styles, one entry per open tag, restored by endInnerStyles.
		/// </summary>
		private Array<BoxStyleInterface> styles;
		private BoxStyleInterface currentStyle;
		
		/// <summary>
		/// Attribute table used only by INIT_READ_MODE and INIT_WRITE_MODE and created when
		/// INIT_WRITE_MODE is set.
		/// </summary>
		private Hash<string> atts;
		
		private string storeTag;
		private string storeQTag;
		
		BoxInfo boxInfo;
		
		private DefaultStylesProvider defaultStyles;
		
		public Serializer() {
			stackCurrentPos = new ArrayInt();
			stackCurrentList = new Array<Array<Xml>>();
			styles = new Array<BoxStyleInterface>();
			currentStyle = new BoxStyle();
			mode = INIT_MODE;
			isTopBox = true;
		}
		
		/// <summary>
		/// Only INIT_WRITE_MODE and GET_BOX_INFO allocate fresh storage, so switching to
		/// INIT_READ_MODE reads the table filled by the last INIT_WRITE_MODE pass.
		/// </summary>
		public void setMode(int m) {
			mode = m;
			if (mode == INIT_WRITE_MODE) {
				atts = new Hash<string>();
			}
			if (mode == GET_BOX_INFO) {
				boxInfo = new BoxInfo();
			}
		}
		
		public int getMode() { return mode; }
		
		public string exchangeString(string name, string s, string dflt) {
			return exchangeObject(name, s, dflt, "string");
		}
		
		/// <summary>
		/// Passes the style through as a CSS string and parses the result back into a hash,
		/// returning null when the exchanged string is null.
		/// </summary>
		public Hash<string> exchangeStyle(string name, Hash<string> h, Hash<string> dflt) {
			string a = CSSUtils.hashToCss(h);
			string b = CSSUtils.hashToCss(dflt);
			a = exchangeString(name, a, b);
			if (a == null) return null;
			return CSSUtils.cssToHash(a);
		}
		
		/// <summary>
		/// Read-like modes return the stored text or the default as a string, GET_BOX_INFO records
		/// the property, and every other path returns obj as a string.
		/// </summary>
		public string exchangeObject(string name, Object obj, Object dflt, string type) {
			if (mode == WRITE_MODE) {
				// Names starting with "#" are skipped when writing or reading XML but still go
				// through the attribute table in the INIT modes.
				if (!StringTools.StartsWith(name, "#")) {
					// Values equal to the default are removed from the element instead of written,
					// so reading falls back to dflt.
					if (obj == null || (obj == dflt && obj == null) || obj.Equals(dflt)) current.remove(name); else current.set(name, obj.ToString());
				}				
			} else if (mode == READ_MODE) {
				if (!StringTools.StartsWith(name, "#")) {
					string a = WXmlUtils.getAttribute(current, name);
					if (a == null) return safeToString(dflt); 
					return a;
				}
			} else if (mode == DEFAULT_READ_MODE) {
				if (!StringTools.StartsWith(name, "#")) return safeToString(dflt); 
			} else if (mode == INIT_READ_MODE) {
				string a = atts.get(name);
				if (a == null) return safeToString(dflt);
				return a;
			} else if (mode == INIT_WRITE_MODE) {
				if (obj == null) atts.remove(name); else atts.set(name, obj.ToString());
			} else if (mode == GET_BOX_INFO) {
				boxInfo.props.push(new Object[]{name, obj, dflt, type});
			}
			return safeToString(obj);
		}
		
		public string safeToString(Object obj) {
			if (obj == null) return null; else return obj.ToString();
		}
		
		public bool exchangeBoolean(string name, bool b, bool dflt) {
			string a = exchangeObject(name, StdBoolean.valueOf(b), StdBoolean.valueOf(dflt), "boolean");
			// Only the exact text "true" gives true; a missing value gives dflt.
			if (a == null) return dflt; else return StdBoolean.valueOf(a.Equals("true")).booleanValue();
		}
		
		public int exchangeInteger(string name, int b, int dflt) {
			string a = exchangeObject(name, b, dflt, "integer");
			if (a == null) return dflt; else return Std.parseInt(a);
		}
		
		/// <summary>
		/// Reports v only when writing; every other mode returns dflt.
		/// </summary>
		public int exchangeChoice(string name, int v, string[] ss, int dflt) {
			if (mode == WRITE_MODE) return v;
			return dflt;
		}

		/// <summary>
		/// Writing adds s as a text child of the current element; reading returns that element's
		/// unescaped content.
		/// </summary>
		public string exchangeText(string s, string dflt) {
			if (mode == WRITE_MODE) {
				Xml a = WXmlUtils.createPCData(current, s);
				current.addChild(a);
			} else if (mode == READ_MODE) {
				return WXmlUtils.htmlUnescape(WXmlUtils.getElementContent(current));
			} else if (mode == INIT_READ_MODE) {
				string b = atts.get("#text");
				if (b == null) return safeToString(dflt);
				return b; 
			} else if (mode == INIT_WRITE_MODE) {
				if (s == null) atts.remove("#text"); else atts.set("#text", s);
			}
			return s;
		}
		
		/// <summary>
		/// Handles a box that can be stored under one of several tags, chosen by a state index. The
		/// box calls this once per alternative: INIT registers every tag, while the GET and WRITE
		/// modes remember the tag whose index equals the box's current state. READ returns desired
		/// when the element name captured by beginTagQFirst matches, so the box can set its state
		/// from it. beginTagQLast then opens the remembered tag.
		/// </summary>
		public int beginTagQ(AbstractBox box, string tag, int current, int desired) {
			if (mode == INIT_MODE) {
				storeTag = null;
				tag2Box.set(tag, box);
			}
			if (mode == GET_TAG_MODE) {
				if (current == desired) storeTag = tag;
			}
			if (mode == GET_BOX_INFO) {
				if (current == desired) storeQTag = tag;
			}
			if (mode == WRITE_MODE) {
				if (current == desired) storeQTag = tag;
			}
			if (mode == READ_MODE) {
				if (beginTagQName.Equals(tag)) {
					storeQTag = tag;
					return desired;
				}
			}
			return current;
		}
		
		public void beginTagQFirst() {
			if (mode == READ_MODE) {
				Xml first = currentList[currentPos];
				beginTagQName = first.nodeName;
			}
		}
		
		public void beginTagQLast(AbstractBox box) {
			if (storeQTag != null) beginTag(box, storeQTag);
		}
		
		/// <summary>
		/// Throws when reading finds a different element than expected.
		/// </summary>
		public void beginTag(AbstractBox box, string tag) {
			bool a = beginQTag(box, tag);
			if (!a) throw new Error("Tag " + tag + " not found.");
		}

		/// <summary>
		/// In WRITE_MODE, the new element becomes the current node until endTagQ moves back to its
		/// parent.
		/// </summary>
		public bool beginQTag(AbstractBox box, string tag) {
			if (mode == INIT_MODE) {
				tag2Box.set(tag, box);
			}
			if (mode == GET_TAG_MODE) {
				storeTag = tag;
			}
			if (mode == GET_BOX_INFO) {
				boxInfo.tagName = tag;
			}
			if (mode == WRITE_MODE) {
				Xml c = current.createElement(tag);
				current.addChild(c);
				current = c;
				beginInnerStyles(box);
			}
			if (mode == READ_MODE) {
				if (pushNext(tag)) {
					beginInnerStyles(box);
				} else {
					return false;
				}
			}
			return true;
		}
		
		/// <summary>
		/// Succeeds only when the next unread sibling has this name. The position is advanced past
		/// it before saving, so reading resumes after it once popCurrent runs, and the cursor then
		/// restarts at 0 inside its element children.
		/// </summary>
		private bool pushNext(string tag) {
			if (currentPos >= currentList.Length) return false;
			Xml e = currentList[currentPos];
			if (!e.nodeName.Equals(tag)) return false;
			currentPos++;
			pushCurrent();
			current = e;
			currentPos = 0;
			currentList = WXmlUtils.getElements(current);
			return true;
		}
		
		public void endTagQ() {
			if (mode == WRITE_MODE) {
				endInnerStyles();
				current = current.parent();
			} else if (mode == READ_MODE) {
				endInnerStyles();
				popCurrent();
			}
		}
		
		/// <summary>
		/// In write mode, the tag given must equal the open element's name.
		/// </summary>
		public void endTag(string tag) {
			if (mode == WRITE_MODE) {
				string xmlTag = current.nodeName;
				if (!xmlTag.Equals(tag)) throw new Error("Begin and end tags do not match.");
			}
			endTagQ();
		}
		
		private void pushCurrent() {
			stackCurrentList.push(currentList);
			stackCurrentPos.push(currentPos);
		}
		
		private void popCurrent() {
			currentList = stackCurrentList.pop();
			currentPos = stackCurrentPos.pop();
			current = current.parent();
		}
		
		/// <summary>
		/// Reading keeps appending boxes until the current element list is used up.
		/// </summary>
		public void serializeChildren(AbstractBox box) {
			bool wasTopBox = isTopBox;
			isTopBox = false;
			if (mode == Serializer.WRITE_MODE) {
				for (int i = 0; i < box.getCount(); i++) {
					serializeBox(box.getChild(i));
				}
			} else if (mode == Serializer.READ_MODE) {
				AbstractBox b;
				do {
					b = getNextChildren();
					if (b != null) box.appendBox(b);
				} while (b != null);
			}
			isTopBox = wasTopBox;
		}
		
		/// <summary>
		/// pos[i] is the index of the child stored at position i. For example, with pos {1,0}
		/// writing emits child 1 then child 0, and reading puts the first element in slot 1 and the
		/// second in slot 0, then appends slot 0 before slot 1.
		/// </summary>
		public void serializeChildrenOrder(AbstractBox box, int[] pos) {
			int i;
			if (mode == Serializer.WRITE_MODE) {
				for (i = 0; i < pos.Length; i++) serializeBox(box.getChild(pos[i]));
			} else if (mode == Serializer.READ_MODE) {
				AbstractBox[] b = new AbstractBox[pos.Length];
				for (i = 0; i < pos.Length; i++) {
					b[pos[i]] = getNextChildren();
				}
				for (i = 0; i < pos.Length; i++) box.appendBox(b[i]);
			}
		}
		
		/// <summary>
		/// Writes the last child first; reading inserts each box at the front, so the original
		/// order comes back.
		/// </summary>
		public void serializeChildrenInverseOrder(AbstractBox box) {
			if (mode == Serializer.WRITE_MODE) {
				int j = box.getCount();
				for (int i = 0; i < box.getCount(); i++) {
					serializeBox(box.getChild(j - i - 1));
				}
			} else if (mode == Serializer.READ_MODE) {
				AbstractBox b;
				do {
					b = getNextChildren();
					if (b != null) box.insertBox(0, b);
				} while (b != null);
			}
		}
		
		public void serializeChild(AbstractBox box, int i) {
			if (mode == Serializer.WRITE_MODE) {
				serializeBox(box.getChild(i));
			} else if (mode == Serializer.READ_MODE) {
				AbstractBox b = getNextChildren();
				box.appendBox(b);
			}
		}
		
		/// <summary>
		/// Returns null at the end of the list. Otherwise it clones the prototype registered for
		/// the element name and lets the clone read itself; its beginTag call consumes the element
		/// and advances currentPos.
		/// </summary>
		private AbstractBox getNextChildren() {
			if (currentPos >= currentList.Length) return null;
			Xml x = currentList[currentPos];
			AbstractBox b = tag2Box.get(x.nodeName);
			if (b == null) throw new Error("Unknown node " + x.nodeName);
			AbstractBox b2 = b.cloneBox();
			serializeBox(b2);
			return b2;
		}
		
		public void serializeBox(AbstractBox box) {
			if (mode == Serializer.GET_BOX_INFO) {
				// A new BoxInfo per box, so geStoreBoxInfo returns the last box serialized.
				boxInfo = new BoxInfo();
			}
			box.onSerialize(this);
		}
		
		public Xml toXml(AbstractBox box) {
			Xml xml = Xml.createDocument();
			current = xml;
			serializeBox(box);
			// Balanced begin and end tags leave current back on the document node.
			return current;
		}
		
		/// <summary>
		/// When the XML has no known element to read, the whole XML text, unescaped, becomes a
		/// single text box.
		/// </summary>
		public AbstractBox fromXml(Xml xml) {
			current = xml;
			currentList = WXmlUtils.getElements(xml);
			currentPos = 0;
			AbstractBox b = getNextChildren();
			if (b == null) {
				TextBox t = new TextBox();
				string s = xml.ToString();
				t.setText(WXmlUtils.htmlUnescape(s));
				return t;
			}
			return b;
		}

		/// <summary>
		/// Writes or reads the box's own styling as MathML attributes. The inherited style a joins
		/// the provider defaults, the box default and the styles of the enclosing tags, without the
		/// display style flag. s keeps only what differs from a, so only differences are written.
		/// Reading rebuilds s from the attributes and stores it on the box. The joined result then
		/// becomes the inherited style for nested tags.
		/// </summary>
		public void beginInnerStyles(AbstractBox box) {
			styles.push(currentStyle);
			BoxStyleInterface b, c, a;
			if (defaultStyles != null) {
				b = defaultStyles.getDefaultStyles();
				c = defaultStyles.getDefaultStyle(box);
				BoxStyle d = BoxStyle.join(b, c);
				d = BoxStyle.join(d, currentStyle);
				d.removeFromFlag(BoxStyle.DISPLAY_STYLE_FLAG);
				a = d;
			} else {
				a = currentStyle;
			}
			a = normalizeBoldItalic(a, null);
			BoxStyle s = BoxStyle.removeEqual(box.styles, a);
			s = normalizeBoldItalic(s, a);
			
			bool hasBold = false, bold = false, italic = false;
			// Bold and italic are encoded together as mathvariant; when both flags are set false
			// the variant is "normal".
			if (s.isFlagMask(BoxStyle.BOLD_FLAG) || s.isFlagMask(BoxStyle.ITALIC_FLAG)) {
				hasBold = true;
				bold = s.isFlag(BoxStyle.BOLD_FLAG);
				italic = s.isFlag(BoxStyle.ITALIC_FLAG);
			}		
			string mathVariant;
			if (hasBold) {
				if (bold && italic) {
					mathVariant = "bold-italic";
				} else if (bold) {
					mathVariant = "bold";
				} else if (italic) {
					mathVariant = "italic";
				} else {
					mathVariant = "normal";
				}
			} else {
				mathVariant = "";
			}				
			
			Hash<string> style = null;
			if (mode == WRITE_MODE) {
				style = BoxStyle.getParams(s);
			}
			style = exchangeStyle("style", style, null);
			if (style != null && mode == READ_MODE) {
				BoxStyle v = new BoxStyle();
				v.setParams(style);
				s.joinMe(v);
			}
			string mathVariant2 = exchangeString("mathvariant", mathVariant, "");
			string color = "";
			if (s.isFlagMask(BoxStyle.COLOR_FLAG)) {
				// Color is written as "#" followed by six hex digits.
				color = "#" + WInteger.toHex(s.getColor(), 6);
			}
			color = exchangeString("mathcolor", color, "");
			string display = "";
			if (s.isFlagMask(BoxStyle.DISPLAY_STYLE_FLAG)) {
				display = s.getDisplayStyle() ? "true" : "false"; 
			}
			display = exchangeString("displaystyle", display, "");
			if (mode == READ_MODE) {
				hasBold = false;						
				if (mathVariant2.Equals("bold-italic")) {
					hasBold = true; bold = true; italic = true;
				} else if (mathVariant2.Equals("bold")) {
					hasBold = true; bold = true; italic = false;
				} else if (mathVariant2.Equals("italic")) {
					hasBold = true; bold = false; italic = true;
				} else if (mathVariant2.Equals("normal")) {
					hasBold = true; bold = false; italic = false;
				}
				if (hasBold) {
					// A flag read from mathvariant is stored only where it differs from the
					// inherited value.
					if (a == null || a.isFlag(BoxStyle.ITALIC_FLAG) != italic) s.setFlag(BoxStyle.ITALIC_FLAG, italic);
					if (a == null || a.isFlag(BoxStyle.BOLD_FLAG) != bold) s.setFlag(BoxStyle.BOLD_FLAG, bold);
				}
				if (color.Length > 0) {
					s.setColor(WInteger.parseHex(color.Substring(1)));
				}
				if (display.Length > 0) {
					s.setDisplayStyle(display.Equals("true") ? true : false);
				}
				box.styles = s;
			}
			currentStyle = BoxStyle.join(currentStyle, s);
		}
		
		public void endInnerStyles() {
			currentStyle = styles.pop();
		}
		
		public string getStoreTag() { return storeTag; }
		
		public BoxInfo geStoreBoxInfo() { return boxInfo; }
		
		public void setDefaultStylesProvider(DefaultStylesProvider dsp) { defaultStyles = dsp; }
		
		/// <summary>
		/// When only one of the bold and italic flags is set, the other is filled in from b2, or
		/// false without b2, so the two always travel as a pair.
		/// </summary>
		private BoxStyle normalizeBoldItalic(BoxStyleInterface b1, BoxStyleInterface b2) {
			BoxStyle b1b = BoxStyle.newBoxStyle(b1);
			if (b1.isFlagMask(BoxStyle.ITALIC_FLAG)) {
				if (!b1.isFlagMask(BoxStyle.BOLD_FLAG)) {
					bool bold = (b2 == null) ? false : b2.isFlag(BoxStyle.BOLD_FLAG);
					b1b.setFlag(BoxStyle.BOLD_FLAG, bold);
				}
			} else {
				if (b1.isFlagMask(BoxStyle.BOLD_FLAG)) {
					bool italic = (b2 == null) ? false : b2.isFlag(BoxStyle.ITALIC_FLAG);
					b1b.setFlag(BoxStyle.ITALIC_FLAG, italic);
				}
			}
			return b1b;
		}
		
	}
}
