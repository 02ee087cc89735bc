  /*
   * Represents a character range of one TextBox, between positions x0 and x1, where -1 is before
   * the first character. Insertion and deletion rebuild the box text from leftText and rightText,
   * move x1 and call notifyChange. getSelectionBox copies the selected text into a new TextBox
   * carrying the same styles.
   */
  using com.belrabex.editor.formula;
  using com.belrabex.editor.formula.box;
  using com.belrabex.std;

namespace com.belrabex.editor.formula.box
{
	public class TextSelection : AbstractSelection
	{
		public TextBox box;
		
		public TextSelection() : base()
		{}
		
		public static TextSelection newTextSelection0(TextBox box, int x0, int x1, AbstractSelection left, AbstractSelection right) 
        {
			TextSelection ts = new TextSelection();
			ts.box = box;
			ts.x0 = x0;
			ts.x1 = x1;
			ts.left = left;
			ts.right = right;
			return ts;
		}
		
		public override void  insertBox(AbstractBox b) 
        {
			// b must be a TextBox. Example: "abc" with x0 0 and x1 1, inserting "Z", gives "a" +
			// "Z" + "c" = "aZc", and x1 becomes 0 + 1 = 1.
			TextBox tb = ((TextBox) b);
			box.setText(box.leftText(x0) + tb.getText() + box.rightText(x1));
			x1 = x0 + tb.getText().Length;
			box.notifyChange();
		}

		public override bool deleteSelection(bool beforeInsert) {
			// The range collapses to a caret at x0.
			box.setText(box.leftText(x0) + box.rightText(x1));
			x1 = x0;
			box.notifyChange();
			return true;
		}
		
		public override SelectableBox getBox() 
        {
			return box;
		}
		
		public override int getBeginPosition() {
			return BoxUtils.getPositionToTop(box) + x0;
		}
		public override int getEndPosition() {
			return BoxUtils.getPositionToTop(box) + x1;
		}
		
		public override bool isEditable() {
			return true;
		}
		
		public override bool fillToLeft()
        {
			// -1 is the position before the first character.
			this.x0 = -1;
			return true;
		}
		
		public override bool fillToRight()
        {
			this.x1 = box.getText().Length - 1;
			return true;
		}

		public override AbstractBox getSelectionBox() {
			TextBox newTextBox = new TextBox();
			newTextBox.setText(box.midText(x0, x1));
			BoxUtils.copyStyles(box, newTextBox);
			
			return newTextBox;
		}
	}
}
