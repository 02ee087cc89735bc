// Bitmap wrapper for image tests: read, save, pixel comparison and difference image.
using System.Drawing;
using System.Drawing.Imaging;

namespace com.belrabex.system
{
	public class ImageForTest
	{
		public Bitmap bi;

		public void read(string path)
		{
			using (Bitmap b = new Bitmap(path)) bi = new Bitmap(b);
		}

		public void save(string path)
		{
			bi.Save(path, ImageFormat.Png);
		}

		/// <summary>True when both images have the same size and the same pixels.</summary>
		public bool compareImage(ImageForTest other)
		{
			return difference(other) != null && !differs;
		}

		private bool differs;

		/// <summary>White where the pixels agree and red where they differ; null for different sizes.</summary>
		public ImageForTest difference(ImageForTest other)
		{
			if (bi.Width != other.bi.Width || bi.Height != other.bi.Height) return null;
			ImageForTest res = new ImageForTest();
			res.bi = new Bitmap(bi.Width, bi.Height);
			differs = false;
			for (int y = 0; y < bi.Height; y++)
				for (int x = 0; x < bi.Width; x++)
				{
					bool same = bi.GetPixel(x, y).ToArgb() == other.bi.GetPixel(x, y).ToArgb();
					differs |= !same;
					res.bi.SetPixel(x, y, same ? Color.White : Color.Red);
				}
			return res;
		}
	}
}
