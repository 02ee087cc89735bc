/*
 * Lays out and paints an mfrac element with numerator child 0 and denominator child 1. They are
 * stacked with a rule between them, or, when the bevelled attribute is true, set side by side with
 * a slanted stroke. When the fraction is in display style, onStyle turns display style off for
 * both children.
 */
using System;

using com.belrabex.std;

namespace com.belrabex.editor.formula.box
{
	public class FractionBox : AbstractBox
	{
		private bool bevelled;
		
		public override void onCalc(GraphicsContext gc)
		{
			if (bevelled) onCalcBevelled(gc);
			else onCalcVertical(gc);
		}

		private void onCalcVertical(GraphicsContext gc)
		{
			// horizontalCenter sets width and x values first; onCalcHelper then sets only the
			// vertical values.
			BoxUtils.horizontalCenter(this, gc.getLength(0.3));

			AbstractBox numerator = getChild(0);
			AbstractBox denominator = getChild(1);

			ArrayInt baselines = new ArrayInt();
			int middle = gc.getMiddle();
			
			// Puts the numerator's bottom gc.getLength(0.1) above the axis and the denominator's
			// top the same distance below it, as baseline offsets for onCalcHelper.
			baselines[0] = -middle - gc.getLength(0.1) - (numerator.height - numerator.baseline);
			baselines[1] = -middle + gc.getLength(0.1) + denominator.baseline;

			BoxUtils.onCalcHelper(gc, this, baselines);

		}
		
		private void onCalcBevelled(GraphicsContext gc)
		{
			AbstractBox numerator = getChild(0);
			AbstractBox denominator = getChild(1);
			
			int margin = gc.getLength(0.3);

			// Height is the taller child plus a margin; the numerator is centred in the upper
			// part, the denominator is shifted down by the margin, and the baseline sits at half
			// height plus the axis offset.
			height = IntegerTools.max(numerator.height, denominator.height) + margin;

			numerator.y = (int)Math.Round((height - margin - numerator.height) / 2.0);
			denominator.y = margin + (int)Math.Round((height - margin - denominator.height) / 2.0);

			baseline = (int)Math.Round(height / 2.0) + gc.getMiddle();

			numerator.x = 0;
			// The denominator starts after the numerator plus half the vertical overlap of the two
			// children plus one pixel.
			denominator.x = numerator.x + numerator.width + (int)Math.Floor((numerator.y + numerator.height - denominator.y + 1) / 2.0) + 1;

			width = denominator.x + denominator.width;

		}
		
		public override void onPaint(GraphicsContext gc)
		{
			
			int thickness = gc.getLength(0.1);

			if (bevelled)
			{

				
				int margin = gc.getLength(0.3);

				int displ = gc.getLength(0.06);

				AbstractBox numerator = getChild(0);
				double middlechar = -((numerator.y + numerator.height) / -2.0) + numerator.width;

				gc.drawLine((int)Math.Round((height - margin) / -2.0 + middlechar) - displ, height - margin + 2*displ,
				(int)Math.Round(margin / -2.0 + middlechar) + displ, 2 * (int)Math.Round((margin - 1) / 2.0) - 2 * displ);

			}
			else
			{
				// Rule drawn at axis height, inset by the line thickness on each side.
				gc.drawHorizontalLine(0, thickness, baseline - gc.getMiddle(), width - 2*thickness);
			}

		}


		public override void onSerialize(Serializer s)
		{
			s.beginTag(this, "mfrac");

			bevelled = s.exchangeBoolean("bevelled", bevelled, false);

			s.serializeChildren(this);

			s.endTag("mfrac");
		}

		public override void onStyle()
		{
			base.onStyle();
			
			if (styles.getDisplayStyle())
			{
				getChild(0).styles.setDisplayStyle(false);
				getChild(1).styles.setDisplayStyle(false);
			}

		}

		public override void trimChildren()
		{
			BoxUtils.ensureTokensBox(this);
		}

		public override AbstractBox cloneBox()
		{
			FractionBox b = new FractionBox();
			onCloneBox(b);
			return b;
		}

	}
}
