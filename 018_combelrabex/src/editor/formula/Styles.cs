using com.belrabex.std;

namespace com.belrabex.editor.formula
{
	public class Styles
	{
		public static int UNDEFINED = -1;

		public static int AXIS = 0;
		
		public static int BASELINE = 1;
		
		public static int MIDDLE = 2;
		
		public static int TOP = 3;
		
		public static int BOTTOM = 4;
		
		public static int CENTER = 5;
		
		public static int LEFT = 6;

		public static int RIGHT = 7;

		public static string[] halign =
		{
			"left",
			"center",
			"right",
		};

		public static string[] mathmlValign =
		{
			"axis",
			"top",
			"center",
			"bottom",
			"baseline",
		};
		
		public static string[] cssValign =
		{
			"",
			"top",
			"middle",
			"bottom",
			"baseline",
		};

		/// <summary>
		/// Get a BoxStyle that has a font that fits a certain height.
		/// </summary>
		/// <param name="graphicsContext">The graphics context.</param>
		/// <param name="height">The desired height in layout units.</param>
		/// <returns>A new BoxStyle with a font size that fits.</returns>
		public static BoxStyle newFontWithSize(GraphicsContext graphicsContext, int height)
		{
			int charHeight = graphicsContext.getHeight("x");
			BoxStyleInterface currentStyle = graphicsContext.getStyle();
			return BoxStyle.newFontSizeP(height * currentStyle.getP() / charHeight);
		}

		public static int getSize(GraphicsContext gc, string name, int dflt)
		{
			return dflt;
		}
		
		public static int parseSize(GraphicsContext gc, string size)
		{
			return 0;
		}
	}
}
