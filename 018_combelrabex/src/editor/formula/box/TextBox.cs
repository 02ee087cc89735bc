  /*
   * Leaf box holding a string, its MathML kind (mtext, mi, mn or mo) and, for operators,
   * attributes from an operator dictionary. setText picks the kind from the first character and
   * refreshes the operator attributes. onCalc measures the text and adds operator spacing or
   * large-operator adjustments plus an italic correction. It also caches prefix widths for caret
   * and selection geometry. onPostCalc recalculates when the operator's form or the right
   * neighbour changes, and stretches stretchy operators to the parent. Selection positions run
   * from -1, before the first character, to Length-1.
   */
  using System;
  using com.belrabex.common;
  using com.belrabex.std;
  using com.belrabex.editor.formula;
  using com.belrabex.editor.formula.box;

namespace com.belrabex.editor.formula.box
{
	/**
	* Textboxes are the smaller elements in the MathML tree. They are usually used
	* to put together symbols, numbers or text, but also empty elements (0-length string)
	* can be in a textbox. Textboxes are responsible of the most of the edition of BELRABEX,
	* meaning that the rest of elements can only can contain textboxes within them but
	* user cannot modify them directly by adding or deleting components.
	*/
	public class TextBox : SelectableBox
	{
		
		public static int TEXT_MTEXT = 0;
		public static int TEXT_MI = 1;
		public static int TEXT_MN = 2;
		public static int TEXT_MO = 3;
		
		private string text;
		/// <summary>
		/// widths[k] is the width of the first k characters, ending with the full box width. It is
		/// rebuilt in every onCalc and is not copied by clones.
		/// </summary>
		private ArrayInt widths;
		public int type;
		/// <summary>
		/// opAtts holds the effective attributes, while charOpAtts holds the dictionary values for
		/// the current text and form. Merging and serialization use charOpAtts as the defaults.
		/// </summary>
		private OperatorAttributes opAtts;
		private OperatorAttributes charOpAtts;
		/// <summary>
		/// The right sibling seen by the last italic check in onCalc.
		/// </summary>
		private AbstractBox rightBrother;
		
		
		public TextBox() 
        {
			type = TEXT_MTEXT;
		}
		
		public static TextBox newTextBox0(string text) 
        {
			TextBox tb = new TextBox();
			tb.setText(text);
			return tb;
		}
		
		public override void  onCalc(GraphicsContext gc) 
        {
			width = gc.getWidth(this.text);
			height = gc.getHeight(this.text);
			baseline = gc.getBaseline(this.text);
			
			if(type == TEXT_MO) {
				if(this.opAtts.largeop) {
					if(width == 0) {
					//Empty argument operators move across x axis, a little hacky..
						width = gc.getLength(0.5);
						height = gc.getLength(1.0);
						baseline = gc.getLength(0.85);
					}
					
					// Large operators have their baseline lowered by getLength(0.1); onPaint adds
					// it back while drawing.
					baseline -= gc.getLength(0.1);
					
				} else {
					// Ordinary operators add their lspace and rspace to the measured width.
					width += getActualSpace(gc, opAtts.lspace);
					width += getActualSpace(gc, opAtts.rspace);
				}
			}
			
			if(actualStyles.isFlag(BoxStyle.ITALIC_FLAG)) {
				rightBrother = this.getBrother(1);
				// Italic correction: getLength(0.05) is added when there is no next sibling or the
				// next sibling is not italic.
				if(rightBrother == null || !rightBrother.actualStyles.isFlag(BoxStyle.ITALIC_FLAG)) {
					width += gc.getLength(0.05);
				}
			}
			
			// Example: "ab" gives [0, width of "a", width]. The last entry is the whole box width,
			// including spacing. Empty text gives [0, width].
			widths = new ArrayInt();
			widths.push(0);
			for(int i = 1; i < text.Length; i++) {
				widths.push(gc.getWidth(text.Substring(0, i)));
			}
			widths.push(width);
		}
		
		public override bool onPostCalc(GraphicsContext gc) 
        {
			bool changed = false;
			if(type == TEXT_MO) {
				// The form depends on the box's position in its parent, so moving the box can
				// change its dictionary attributes.
				if(this.opAtts.form != this.getForm()) {
					updateOpAtts();
					gc.setStyle(this.actualStyles);
					onCalc(gc);
					changed = true;
				}
				
				if(this.opAtts.stretchy) {
					
					// Only the first character is checked. A stretched operator takes the parent's
					// height, baseline and stretchy width for its position.
					if(new StretchyChar().canStretch(text[0])) {
						AbstractBox parent = this.getParent();
						this.height = parent.height;
						this.baseline = parent.baseline;
						this.width = parent.getStretchyWidth(childPos);
						changed = true;
					}
				}
			}
			
			// The italic correction depends on the right neighbour, so a changed neighbour forces
			// a recalculation.
			if(rightBrother != this.getBrother(1) &&
            actualStyles.isFlag(BoxStyle.ITALIC_FLAG)) {
				gc.setStyle(this.actualStyles);
				this.onCalc(gc);
				changed = true;
			}
			
			return changed;
		}
		
		public override void  onPaint(GraphicsContext gc) 
        {
			// The baseline is restored at the end, so painting does not alter the calculated
			// value.
			int oldBaseline = baseline;
			if(type == TEXT_MO && opAtts.largeop) baseline += gc.getLength(0.1);
			if(text.Length == 0) {
				//For empty text we draw a square.
				BoxUtils.drawBoxRectangle(gc, this, 0, gc.getLength(0.1), 0, 0);
			}else {
				// lspace becomes the x offset of the text; large operators get none.
				int lspace = type == TEXT_MO && !opAtts.largeop ? getActualSpace(gc, opAtts.lspace) : 0;
				if(type == TEXT_MO && opAtts.stretchy) {
					new StretchyChar().draw(gc, text[0], lspace, 0, baseline, width, height);
				}else {
					gc.drawText(0, text, lspace, 0, baseline);
				}
			}
			baseline = oldBaseline;
		}
		
		public override void  onStyle() 
        {
            base.onStyle();
			if(type == TEXT_MO && this.opAtts.largeop) {
				// Large operators get a 200% font size when their first character is very large,
				// and 150% otherwise.
				int percentage = (text != null && text.Length>0 && WCharacter.isVeryLarge(text[0])) ? 200 : 150;
				this.styles = BoxStyle.join(this.styles, BoxStyle.newFontSizeP(percentage));
			}
		}
		
		public void  setText(string t) 
        {
			this.invalidate();
			// The kind comes from the first character: a digit gives mn, an identifier character
			// gives mi, and anything else gives mo. Empty text gives mtext. An empty large
			// operator stays mo when it is filled.
			if(t.Length > 0) {
				int c = t[0];
				if(type == TEXT_MO && opAtts.largeop && text.Length == 0) {
					type = TEXT_MO;
				}
				else if(WCharacter.isDigit(c)) type = TEXT_MN;
				else if(WCharacter.isIdentifier(c)) type = TEXT_MI;
				else type = TEXT_MO;
			}else {
				type = TEXT_MTEXT;
			}
			updateText(t);
		}
		
		public override int getLocalPositions() 
        {
			// This is the last valid position; empty text gives -1.
			return text.Length - 1;
		}
		
		public override AbstractSelection getSelection(int x0, int x1, AbstractSelection left, AbstractSelection right) 
        {
			return TextSelection.newTextSelection0(this, x0, x1, left, right);
		}
		
		public override bool isEditableLocalPosition(int x, bool selection) 
        {
			// Example: for "abc" only 0 and 1 are editable.
			return x >= 0 && x < text.Length - 1;
		}
		
		public override Array<Rectangle> getSelectionRectangles(int x0, int x1) 
        {
			// Position p maps to widths[p + 1], so -1 is width 0. If both ends have the same
			// width, a 1-pixel rectangle marks the caret.
			int width0 = getWidth(x0 + 1);
			int width1 = getWidth(x1 + 1);
			if(width0 > width1) {
				int tmp = width0;
				width0 = width1;
				width1 = tmp;
			}
			
			if(width0 == width1) {
				width1++;
			}
			
			Array<Rectangle> r = new Array<Rectangle>();
			r[0] = Rectangle.newRectangle0(width0, 0, width1 - width0, this.height);
			return r;
		}
		
		private int getWidth(int i) 
        {
			int width = widths[i];
			if(isRTL()) {
				// Right-to-left text is measured from the right edge.
				return this.width - width;
			}else return width;
		}
		
		private void  updateText(string t) 
        {
			text = t;
			if(type == TEXT_MO) {
				updateOpAtts();
			}
		}
		
		private void  updateOpAtts() 
        {
			// On the first call charOpAtts is null, so the dictionary values are used unchanged.
			// Later calls merge the previous defaults and effective values into the new copy.
			OperatorAttributes updatedCharOpAtts = new OperatorDictionary().getAttributes(text, getForm());
				
			OperatorAttributes updatedOpAtts = new OperatorAttributes(updatedCharOpAtts);
			if(charOpAtts != null) updatedOpAtts.merge(charOpAtts, opAtts);
			
			charOpAtts = updatedCharOpAtts;
			opAtts = updatedOpAtts;
			
		}
		
		private int getForm() 
        {
			// The form is 0 for the first child or when there is no parent, 2 for the last child
			// and 1 in between. A single child counts as 0.
			if(childPos == 0 || getParent() == null) return 0;
			else if(childPos == getParent().getCount() - 1) return 2;
			else return 1;
		}
		
		public override void  onSerialize(Serializer s) 
        {
			s.beginTagQFirst();
			this.type = s.beginTagQ(this, "mtext", this.type, TEXT_MTEXT);
			this.type = s.beginTagQ(this, "mi", this.type, TEXT_MI);
			this.type = s.beginTagQ(this, "mn", this.type, TEXT_MN);
			this.type = s.beginTagQ(this, "mo", this.type, TEXT_MO);
			s.beginTagQLast(this);
			this.type = s.exchangeInteger("#type", type, TEXT_MTEXT);
			// updateText is used instead of setText so that the serialized type is kept rather
			// than derived again from the first character.
			updateText(s.exchangeText(text, ""));
			
			if (this.type == TextBox.TEXT_MO) {
				// Each operator attribute is exchanged with the dictionary value as its default.
				opAtts.stretchy = s.exchangeBoolean("strechy", this.opAtts.stretchy, this.charOpAtts.stretchy);
				this.opAtts.largeop = s.exchangeBoolean("largeop", this.opAtts.largeop, this.charOpAtts.largeop);
				this.opAtts.setLspace(s.exchangeString("lspace", this.opAtts.getLspace(), this.charOpAtts.getLspace()));
				this.opAtts.setRspace(s.exchangeString("rspace", this.opAtts.getRspace(), this.charOpAtts.getRspace()));
			}
			s.endTagQ();
		}
		
		public override void onCloneBox(AbstractBox b) 
        {
			/*
			 * Do not copy fragile caches.
			 * Fonts metrics may change between Graphics elements, what could
			 * make copies of the widths fragment cache wrong. 
			 */
            
            base.onCloneBox(b);
			
		}
		
		public override AbstractBox cloneBox()
		{
			TextBox tb = new TextBox();
			onCloneBox(tb);
			return tb;
		}
		
		public override int getBoxOffset(GraphicsContext gc, int boxDimension) 
        {
			// Non-zero offsets come only from non-empty large operators and letter identifiers.
			// Very large operators answer codes 2, 0 and 3. Other large operators answer 5 and 7,
			// and also 2 and 0 when they end in a symbol.
			if(type == TEXT_MO && opAtts.largeop && text.Length > 0) {
				if(WCharacter.isVeryLarge(text[0])) {
					if(boxDimension == 2) return -gc.getLength(0.3);
					else if(boxDimension == 0) return gc.getLength(0.1);
					else if(boxDimension == 3) return gc.getLength(0.3);
				}else {
					if(boxDimension == 5) return -gc.getLength(0.15);
					else if(boxDimension == 7) return gc.getLength(0.1);
					int c = text[text.Length - 1];
					if(!WCharacter.isDigit(c) && !WCharacter.isIdentifier(c)) {
						if(boxDimension == 2) return -gc.getLength(0.1);
						else if(boxDimension == 0) return -gc.getLength(0.1);
					}
				}
			}
			if(type == TEXT_MI && text.Length > 0) {
				int c = text[0];
				if(WCharacter.isLetter(c)) {
					if(WCharacter.isLowerCase(c)) {
						//lowercase identifiers have a larger shadow
						if(boxDimension == 7) return gc.getLength(0.3);
					}else {
						if(boxDimension == 7) return gc.getLength(0.1);
					}
				}
			}
			return 0;
		}
		
		/// <summary>
		/// x0 is the last character kept. For "abc", leftText(-1) is "" and leftText(1) is "ab".
		/// </summary>
		public string leftText(int x0) 
        {
			if(text.Length == 0) return ""; 
            else return text.Substring(0, (x0 + 1) - (0));
		}
		
		/// <summary>
		/// Returns the characters after x0; for "abc", rightText(1) is "c".
		/// </summary>
		public string rightText(int x0) 
        {
			if(text.Length == 0) return ""; 
            else return text.Substring(x0 + 1);
		}
		
		/// <summary>
		/// Returns the characters after x0 up to x1; for "abcd", midText(0, 2) is "bc".
		/// </summary>
		public string midText(int x0, int x1) 
        {
			if(text.Length == 0) return ""; 
            else return text.Substring(x0 + 1, x1 - x0);
		}
		
		public string getText() 
        {
			return text;
		}
		
		private int getActualSpace(GraphicsContext gc, int space) 
        {
			// The space is in eighteenths, scaled by half the width of "m". Example: space 18 with
			// an "m" width of 10 gives round(1 * 10 * 0.5) = 5.
			int e = gc.getWidth("m");
			double eF = (double)space / 18f;
			return (int)Math.Round((double)eF * e * 0.5f);
		}
		
		private AbstractBox getBrother(int i) 
        {
			if(childPos + i < getParent().getCount() && childPos + i >= 0) {
				return getParent().getChild(childPos + 1);
			}else return null;
		}
		
		public bool isLargeOp() 
        {
			return type == TEXT_MO && opAtts.largeop;
		}
		
		public bool isRTL() 
        {
			return text.Length > 0 && WCharacter.isRTL(text[0]);
		}
	}
	
}
