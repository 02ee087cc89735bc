/*
 * Icon descriptor: a file path with a rectangle inside that file, or MathML for icons without a
 * file. Width is right minus left and height is bottom minus top; for example, bounds 10,20,42,36
 * give 32 by 16.
 */
using com.belrabex.editor.tester;

namespace com.belrabex.editor.toolbar
{
	public class Image
	{
		public int bottom;
		public string filePath;
		public int left;
		public string mathml;
		public int right;
		public int top;

		public Image(string filePath, int left, int top, int right, int bottom, string mathml)
		{
			this.filePath = filePath;
			this.left = left;
			this.top = top;
			this.right = right;
			this.bottom = bottom;
			this.mathml = mathml;
		}

		public int getHeight()
		{
			return this.bottom - this.top;
		}

		public int getWidth()
		{
			return this.right - this.left;
		}
	}
}
