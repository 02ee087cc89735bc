/*
 * Builds small sample formula trees by hand. Each getter assembles boxes, wraps the root box in a
 * new FormulaModel and returns it. getFormula3 reuses two separate getFormula2 results.
 */
using com.belrabex.std;
using com.belrabex.editor.formula;
using com.belrabex.editor.formula.box;

namespace com.belrabex.editor.formula
{
	public class DemoFormula
	{
		public static FormulaModel getFormula1()
        {
			AbstractBox root = new VerticalBox();
			TextBox v = new TextBox();
			v.setText("x");
			root.insertBox(0, v);
			
			FormulaModel fm = new FormulaModel();
			fm.setBox(root);
			return fm;
		}
		
		public static FormulaModel getFormula2()
        {
			// Child index 0 of the fraction holds the numerator and index 1 holds the denominator,
			// as the variable names say.
			FractionBox fb = new FractionBox();
			TextBox numerator = new TextBox();
			numerator.setText("xy");
			fb.insertBox(0, numerator);
			
			TextBox denominator = new TextBox();
			denominator.setText("2");
			fb.insertBox(1, denominator);
			
			FormulaModel fm = new FormulaModel();
			fm.setBox(fb);
			return fm;
		}
		
		public static FormulaModel getFormula3() 
        {
			FormulaModel fm0 = DemoFormula.getFormula2();
			FormulaModel fm1 = DemoFormula.getFormula2();
			
			AbstractBox fb = new FractionBox();
			
			// Child 0 of each fresh fraction is its "xy" numerator, so the result is xy over xy.
			// Calling getFormula2 twice gives two distinct box objects instead of inserting one
			// box twice.
			fb.insertBox(0, fm0.getBox().getChild(0));
			fb.insertBox(1, fm1.getBox().getChild(0));
			
			FormulaModel fm = new FormulaModel();
			fm.setBox(fb);
			return fm;
		}
		
		public static FormulaModel getFormula4() 
        {
			FormulaModel fm;
			
			// appendBox adds at the end, so the call order is the left-to-right order: y, +, then
			// the fraction.
			TokensBox tb = new TokensBox();
			tb.appendBox(TextBox.newTextBox0("y"));
			tb.appendBox(TextBox.newTextBox0("+"));
			
			AbstractBox fb = new FractionBox();
			TokensBox tb2 = new TokensBox();
			tb2.appendBox(TextBox.newTextBox0("x"));
			tb2.appendBox(TextBox.newTextBox0(Std.fromCharCode(8722)));
			tb2.appendBox(TextBox.newTextBox0("1"));
			fb.appendBox(tb2);
			fb.appendBox(TextBox.newTextBox0("2"));
			tb.appendBox(fb);
			
			fm = new FormulaModel();
			fm.setBox(tb);
			return fm;
		}
		
		/// <summary>
		/// Returns a bare subscript box whose only script is an empty TokensBox. It is not wrapped
		/// in a FormulaModel.
		/// </summary>
		public static AbstractBox getBoxSub() 
        {
			SubSupBox sb = new SubSupBox();
			sb.type = SubSupBox.SUB;
			sb.appendBox(new TokensBox());
			
			return sb;
		}
		
	}
}
