/*
 * Inserts boxes into a formula tree at a selection, then keeps the text runs around the edit
 * consistent. insertBox optionally applies styles and hands off to insertBoxImpl. insertBoxImpl
 * recurses until the selection and the inserted box fit each other: it unwraps a TopBox, splits a
 * text run at the caret, unwraps a one-child TokensBox for matrices, or wraps a lone box in a
 * TokensBox. trimTextBox and trimTextBox1 run at the edit boundaries. They split or merge adjacent
 * TextBoxes according to joins, and on insertion they collapse letters that spell a reserved word
 * into one box. getCurrentInsertStyleBox picks the styles a new insertion should inherit.
 */
using System;
using System.Runtime.Serialization.Formatters.Binary;
using com.belrabex.std;
using com.belrabex.common;
using com.belrabex.editor.formula;
using com.belrabex.editor.formula.box;

namespace com.belrabex.editor.formula.box
{
	public class InsertBox
	{
		private DefaultStylesProvider dsp;
		
		public static String reservedWords = "@sin@cos@tan@log@ln@";
		/// <summary>
		/// Single-character code points that isReservedWord treats like reserved words.
		/// </summary>
		public static int[] reservedChars = new int[]{0x2102, 0x2111, 0x2115, 0x211a, 0x211c, 0x211d, 0x2124, 0x2190};
		/// <summary>
		/// When true, styles are applied and inherited only through boxes tagged as mi.
		/// </summary>
		public static bool STYLES_ONLY_MI = false;
		/// <summary>
		/// Lets joins merge two non-italic mi boxes that have equal styles.
		/// </summary>
		public static bool JOIN_NORMAL_MI = true;
		

		public InsertBox(DefaultStylesProvider dsp)
		{
			this.dsp = dsp;
			
		}
		
		/// <summary>
		/// Styles are forced onto the whole subtree only when reason is STYLES_REASON; otherwise
		/// setStyles first restricts them against each box's own styles.
		/// </summary>
		public AbstractSelection insertBox(AbstractSelection sel, AbstractBox top, AbstractBox box, BoxStyle styles, int reason)
		{
			if (styles != null) setStyles(box, styles, reason == FormulaModel.STYLES_REASON, true);
			return insertBoxImpl(sel, top, box);
		}

		/// <summary>
		/// Returns the selection after insertion, or null when no branch accepts the combination.
		/// One case is a MatrixSelection receiving a box that is neither a MatrixBox nor a
		/// one-child TokensBox.
		/// </summary>
		private AbstractSelection insertBoxImpl(AbstractSelection sel, AbstractBox top, AbstractBox box)
		{
			// Captured before any split or deletion, so the recursive calls can reselect the same
			// caret spot in the modified tree.
			int beginPos = sel.getBeginPosition();
			
			if (box is TopBox){
				return insertBoxImpl(sel, top, box.getChild(0));
			}
			
			if (sel is TextSelection){
				TextSelection textSelection = (TextSelection) sel;
				// An empty text run can take the box directly. A non-empty run is split at the
				// caret, and the selection is rebuilt at beginPos so the recursion sees a position
				// between the two halves.
				if (textSelection.box.getText().Length == 0){
					sel.insertBox(box);
					return sel;
				}
				else{
					splitTextBox(textSelection.box, textSelection.x0);
					AbstractSelection s = BoxUtils.select(top, beginPos, 0);
					return insertBoxImpl(s, top, box);
				}
			}

			if (sel is MatrixSelection){
				if (box is TokensBox){
					TokensBox tb = (TokensBox) box;
					if (tb.getCount() == 1){
						return insertBoxImpl(sel, top, tb.getChild(0));
					}
				}
				else
				if (box is MatrixBox){
					sel.insertBox(box);
					return sel;
				}
			}
			
			// MatrixSelection derives from TokensSelection, so it has to be excluded here
			// explicitly.
			if ((sel is TokensSelection) && !(sel is MatrixSelection)){
			
				if (box is TextBox){
					TokensSelection tokensSelection = (TokensSelection) sel;
					TokensBox selectedTokens = (TokensBox) tokensSelection.box;
					// A token list holding only one empty TextBox is treated as a placeholder: the
					// text goes into that box instead of becoming a sibling.
					if (selectedTokens.getCount() == 1 && selectedTokens.getChild(0) is TextBox
							&& ((TextBox) selectedTokens.getChild(0)).getText().Length == 0){						
						TextBox textBox = (TextBox) selectedTokens.getChild(0);
						TextSelection text = TextSelection.newTextSelection0(textBox, 0, 0, null, null);
						text.insertBox(box);
						
						// If the text landed inside an argument ActionBox, that wrapper is
						// dissolved. The caret is then reselected one position earlier, because
						// the wrapper no longer counts.
						if (deleteMaction(text.box)){
							return BoxUtils.select(top, beginPos-1, 0);
						}
						
						return text;
					}					
				}
									
				if (box is TokensBox){
				
					// When the inserted structure starts with an empty argument placeholder and a
					// box sits directly left of a collapsed caret, the placeholder is removed from
					// the inserted box before insertion.
					ActionBox actionBox = getLeftActionArgumentBox(box);
					if (actionBox != null && actionBox.getCount() == 1 && actionBox.getChild(0) is TokensBox 
							&& actionBox.getChild(0).getCount() == 0){

						AbstractBox argumentBox = getArgument((TokensSelection) sel);
						if (argumentBox != null){
							actionBox.getParent().delete(actionBox.childPos, 1);
						}
					}							
					sel.insertBox(box);
											
					if (deleteMaction(sel.getBox())){
						sel = BoxUtils.select(top, beginPos-1, 0);
					}
					return sel;
				}
				else{
					// Any other box is wrapped in a one-element TokensBox and retried, so it goes
					// through the TokensBox branch above.
					box = TokensBox.newTokensBox0(box);
					return insertBoxImpl(sel, top, box);
				}
			}
			return null;
		}


		/// <summary>
		/// Walks up from b to the nearest ActionBox. Only an argument-type one is dissolved: it is
		/// removed from its parent and its children are reinserted at the same index in their
		/// original order. Child 0 is taken each time because delete(0,1) shifts the rest. Returns
		/// false if the first ActionBox found has another type, or if none exists.
		/// </summary>
		private bool deleteMaction(AbstractBox b) {
			if (b is ActionBox) {
				ActionBox aBox = (ActionBox) b;
				if (ActionBox.ACTIONTYPE_ARGUMENT.Equals(aBox.actiontype)) {
					AbstractBox parent = aBox.getParent();
					int pos = aBox.childPos;
					parent.delete(pos, 1);
					int count = aBox.getCount();
					for (int i = 0; i < count; i++) {
						AbstractBox child = aBox.getChild(0);
						aBox.delete(0, 1);
						parent.insertBox(pos + i, child);
					}
					return true;
				}
			}
			else if (b.getParent() != null) {
				return deleteMaction(b.getParent());
			}
			return false;
		}

		/// <summary>
		/// Follows the first-child chain and returns the first argument-type ActionBox. Leaves are
		/// never examined, so a matching ActionBox must have at least one child.
		/// </summary>
		private ActionBox getLeftActionArgumentBox(AbstractBox b) {
			while (b.getCount() > 0){
				if (b is ActionBox){
					ActionBox actionBox = (ActionBox)b;
					if (ActionBox.ACTIONTYPE_ARGUMENT.Equals(actionBox.actiontype)){
						return actionBox;
					}
				}
				b = b.getChild(0);
			}
			return null;	
		}
		
		/// <summary>
		/// Only a collapsed selection with something to its left yields a box; it is the child
		/// immediately before the caret.
		/// </summary>
		private AbstractBox getArgument(TokensSelection s){
			if (s.x0 > 0 && s.x0 == s.x1){
				return s.getBox().getChild(s.x0-1);
			}
			return null;
		}
		
		/// <summary>
		/// Normalises text boxes at x0, and at x1 when the range is non-empty. For a styles change,
		/// every position strictly between them is also normalised, because style boundaries may
		/// now fall inside the range.
		/// </summary>
		public void trimTextBox(AbstractBox b, int x0, int x1, int reason)
		{
			trimTextBox1(b, x0, reason, true);
			if (reason == FormulaModel.STYLES_REASON)
			{
				for (int x = x0 + 1; x < x1; x++)
				{
					trimTextBox1(b, x, reason, false);
				}
			}
			if (x0 != x1)
				trimTextBox1(b, x1, reason, false);
		}

		/// <summary>
		/// At a position inside a text run, the run is split unless its two halves would rejoin. At
		/// a position between two TextBox siblings, they are merged when joins allows it. After an
		/// insertion, the end boundary (begin false) also checks for a reserved word ending there.
		/// </summary>
		public void trimTextBox1(AbstractBox b, int x, int reason, bool begin)
		{
			BoxPosition pos = BoxUtils.findBoxPosition(b, x);
			if (pos.b is TextBox)
			{
				TextBox atb = (TextBox)pos.b;
				String left = atb.leftText(pos.x);
				String right = atb.rightText(pos.x);
				if (!joins(atb, left, atb, right))
				{
					splitTextBox(atb, pos.x);
				}
			}
			if (pos.b is TokensBox)
			{
				TokensBox tbb = (TokensBox)pos.b;
				if (pos.x > 0 && pos.x < tbb.getCount())
				{
					AbstractBox left = tbb.getChild(pos.x - 1);
					AbstractBox right = tbb.getChild(pos.x);
					if (left is TextBox && right is TextBox)
					{
						TextBox ltb = (TextBox)left;
						TextBox rtb = (TextBox)right;
						if (joins(ltb, ltb.getText(), rtb, rtb.getText()))
						{
							ltb.setText(ltb.getText() + rtb.getText());
							tbb.delete(rtb.childPos, 1);
						}
					}
				}

				if (reason == FormulaModel.INSERT_REASON && !begin)
				{
					reservedWord(tbb, pos.x);
				}
			}
		}

		/// <summary>
		/// The right half is a clone, so it keeps the original's styles and type. It is placed
		/// directly after the left half in the same parent.
		/// </summary>
		private void splitTextBox(TextBox tb, int x)
		{
			String left = tb.leftText(x);
			String right = tb.rightText(x);
			tb.setText(left);
			TextBox atb2 = (TextBox)tb.cloneBox();
			atb2.setText(right);
			tb.getParent().insertBox(tb.childPos + 1, atb2);
		}
		
		/// <summary>
		/// Both boxes' styles are refreshed first. Unequal styles never join. Otherwise the last
		/// character of s1 and the first of s2 decide: two digits join; a change of text direction
		/// does not; two word characters join. As a fallback, two mi boxes join when JOIN_NORMAL_MI
		/// is set and the first is not italic.
		/// </summary>
		private bool joins(TextBox tb1, String s1, TextBox tb2, String s2)
		{
			dsp.updateStyles(tb1);
			dsp.updateStyles(tb2);
			bool equalStyle = tb1.styles.equalStyle(tb2.styles);
			if (!equalStyle)
				return false;
			if (s1.Length != 0 && s2.Length != 0)
			{
				int l1 = s1[s1.Length - 1];
				int l2 = s2[0];
				if (WCharacter.isDigit(l1) && WCharacter.isDigit(l2))
					return true; //mi used to insert numbers
				if (!WCharacter.isRTL(l1) == WCharacter.isRTL(l2)) //mixed code between rtl and ltr text should be forbiden
					return false;
				if (WCharacter.isWord(l1) && WCharacter.isWord(l2))
					return true;
			}
			if (tb1.type == TextBox.TEXT_MI && tb2.type == TextBox.TEXT_MI)
			{
				if (JOIN_NORMAL_MI && tb1.styles.equalStyle(tb2.styles) && !tb1.actualStyles.isFlag(BoxStyle.ITALIC_FLAG))
				{
					return true;
				}
			}
			return false;
		}
		
		public BoxStyle getCurrentInsertStyle(AbstractBox top, int x0)
		{
			AbstractBox abStyle = getCurrentInsertStyleBox(top, x0);
			
			if (abStyle != null) return abStyle.styles;
			
			return new BoxStyle();
		}
		
		/// <summary>
		/// Starts from the box left of the caret, or the first child when the caret is at 0. It
		/// then scans that box and its earlier siblings right to left for a TextBox (an mi one
		/// under STYLES_ONLY_MI) that is neither a reserved word nor a large operator. Returns null
		/// if none is found.
		/// </summary>
		public AbstractBox getCurrentInsertStyleBox(AbstractBox top, int x0)
		{
			BoxPosition pos = BoxUtils.findBoxPosition(top, x0);
			AbstractBox lb = pos.b;
			if (pos.b is TokensBox)
			{
				if (pos.x > 0)
				{
					lb = lb.getChild(pos.x - 1);
				}
				else
					if (lb.getCount() > 0)
					{
						lb = lb.getChild(0);
					}
			}
			AbstractBox b = lb.getParent();
			int pos_ = lb.childPos;
			while (pos_ >= 0)
			{
				AbstractBox o = b.getChild(pos_);
				if (o is TextBox && (!STYLES_ONLY_MI || BoxUtils.getTag(o).Equals(Constants.TAG_MI)))
				{
					TextBox atb = (TextBox)o;
					if (!isReservedWord(atb.getText()) && !atb.isLargeOp())
					{
						return o;
					}
				}
				pos_--;
			}
			return null;
		}
		
		/// <summary>
		/// Without force, a is first restricted against b's current styles. The same object a is
		/// then passed down the whole subtree when rec is set.
		/// </summary>
		public void setStyles(AbstractBox b, BoxStyle a, bool force, bool rec)
		{
			String t = BoxUtils.getTag(b);
			if (!force)
				a.restrict(b.styles, true);
			
			if (!STYLES_ONLY_MI || t.Equals(Constants.TAG_MI))
				b.setStyles(a, force, false);
			if (rec)
			{
				for (int i = 0; i < b.getCount(); i++)
					setStyles(b.getChild(i), a, force, rec);
			}
		}

		/// <summary>
		/// Prepends the text of each TextBox left of x0. Once the accumulated string is reserved,
		/// the boxes after index i up to x0 are removed, and box i takes the whole word as
		/// non-italic. Example: children "s","i","n", x0=3: "n", "in", then "sin" at i=0 deletes
		/// two boxes. The scan stops at the first non-text box.
		/// </summary>
		private void reservedWord(TokensBox tb, int x0)
		{
			String text = "";
			int i = x0 - 1;
			while (i >= 0)
			{
				AbstractBox box = tb.getChild(i);
				if (box is TextBox)
				{
					TextBox atb = (TextBox)box;
					text = atb.getText() + text;
					if (isReservedWord(text))
					{
						tb.delete(i + 1, x0 - i - 1);
						atb.setText(text);
						atb.styles.setFlag(BoxStyle.ITALIC_FLAG, false);
						atb.notifyStylesChanged();
					}
				}
				else
				{
					return;
				}
				i--;
			}
		}
		
		private bool isReservedWord(String str)
		{
			if (!(reservedWords.IndexOf("@" + str + "@") < 0))
				return true;
			if (str.Length == 1)
			{
				int i = str[0];
				for (int c = 0; c < reservedChars.Length; c++)
				{
					if (i == reservedChars[c])
						return true;
				}
			}
			return false;
		}
	}
}
