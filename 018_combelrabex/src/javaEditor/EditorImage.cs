// Image the formula is painted on, with its System.Drawing graphics context (fonts, metrics, lines, root sign pieces).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Drawing.Text;
using com.belrabex.editor;
using com.belrabex.system;

namespace com.belrabex.javaEditor
{
	public class EditorImage
	{
		private Bitmap bi;

		/// <summary>Makes a new white image; sizes below 1 give 1.</summary>
		public void create(int width, int height)
		{
			bi = new Bitmap(Math.Max(width, 1), Math.Max(height, 1), PixelFormat.Format32bppArgb);
			using (Graphics g = Graphics.FromImage(bi)) g.Clear(Color.White);
		}

		public GraphicsContext getGraphics()
		{
			return new EditorGraphics(Graphics.FromImage(bi));
		}

		public void save(string path)
		{
			bi.Save(path, ImageFormat.Png);
		}

		/// <summary>
		/// Cuts the image to its drawn pixels (those not of color bg) plus padding on each side.
		/// With centerBaseline "true" the taller of the parts above and below the baseline is
		/// repeated on the other side, so the baseline lies on the vertical middle.
		/// </summary>
		public ImageForTest clipImage(int padding, int baseline, string centerBaseline, int bg)
		{
			int x0 = bi.Width, y0 = bi.Height, x1 = -1, y1 = -1;
			for (int y = 0; y < bi.Height; y++)
				for (int x = 0; x < bi.Width; x++)
					if ((bi.GetPixel(x, y).ToArgb() & 0xffffff) != bg)
					{
						x0 = Math.Min(x0, x); x1 = Math.Max(x1, x);
						y0 = Math.Min(y0, y); y1 = Math.Max(y1, y);
					}
			if (x1 < 0)
			{
				x0 = 0; y0 = 0; x1 = bi.Width - 1; y1 = bi.Height - 1;
			}
			int w = x1 - x0 + 1, h = y1 - y0 + 1;
			int top = padding, bottom = padding;
			if ("true".Equals(centerBaseline))
			{
				int above = baseline - y0, below = y1 + 1 - baseline;
				if (above > below) bottom += above - below; else top += below - above;
			}
			ImageForTest res = new ImageForTest();
			res.bi = new Bitmap(w + 2 * padding, h + top + bottom, PixelFormat.Format32bppArgb);
			using (Graphics g = Graphics.FromImage(res.bi))
			{
				g.Clear(Color.FromArgb(255, Color.FromArgb(bg)));
				g.DrawImage(bi, new System.Drawing.Rectangle(padding, top, w, h), new System.Drawing.Rectangle(x0, y0, w, h), GraphicsUnit.Pixel);
			}
			return res;
		}
	}

	/// <summary>
	/// GraphicsContext over a System.Drawing surface. Font sizes are in pixels: the style's font
	/// size times its proportion P / 100. Characters U+F100 to U+F141 are the pieces of the
	/// stretchy root sign and are drawn as lines.
	/// </summary>
	public class EditorGraphics : GraphicsContext
	{
		private Graphics g;
		private int ox, oy;
		private int color;
		private BoxStyleInterface style;
		private FontHelper fontHelper = new FontHelper();
		private Dictionary<string, Font> fonts = new Dictionary<string, Font>();
		private static StringFormat format;

		public EditorGraphics(Graphics g)
		{
			this.g = g;
			g.TextRenderingHint = TextRenderingHint.AntiAlias;
			g.SmoothingMode = SmoothingMode.AntiAlias;
			if (format == null)
			{
				format = (StringFormat)StringFormat.GenericTypographic.Clone();
				format.FormatFlags |= StringFormatFlags.MeasureTrailingSpaces | StringFormatFlags.NoWrap;
			}
		}

		public void beginTranslate(int x, int y, int width, int height) { ox += x; oy += y; }

		public void endTranslate(int x, int y, int width, int height) { ox -= x; oy -= y; }

		public BoxStyleInterface getStyle() { return style; }

		public void setStyle(BoxStyleInterface s) { style = s; color = s.getColor(); }

		public int getColor() { return color; }

		public void setColor(int c) { color = c; }

		public void setBracketsSmaller(bool b) { fontHelper.setBracketsSmaller(b); }

		private float getSize()
		{
			int size = style.getFontSize() > 0 ? style.getFontSize() : 16;
			return (float)(size * style.getP() / 100.0);
		}

		public int getLength(double x) { return (int)Math.Round(x * getSize()); }

		/// <summary>Height of the math axis above the baseline.</summary>
		public int getMiddle() { return getLength(0.3); }

		private Font getFont(string family)
		{
			FontStyle fs = (style.isFlag(BoxStyle.BOLD_FLAG) ? FontStyle.Bold : FontStyle.Regular)
				| (style.isFlag(BoxStyle.ITALIC_FLAG) ? FontStyle.Italic : FontStyle.Regular);
			float size = Math.Max(getSize(), 1f);
			string key = family + "/" + size + "/" + (int)fs;
			Font f;
			if (!fonts.TryGetValue(key, out f))
			{
				FontFamily ff;
				if (family == null || family.Equals("SansSerif")) ff = FontFamily.GenericSansSerif;
				else if (family.Equals("Serif")) ff = FontFamily.GenericSerif;
				else if (family.Equals("Monospaced")) ff = FontFamily.GenericMonospace;
				else try { ff = new FontFamily(family); } catch (ArgumentException) { ff = FontFamily.GenericSansSerif; }
				f = new Font(ff, size, fs, GraphicsUnit.Pixel);
				fonts[key] = f;
			}
			return f;
		}

		private float ascent(Font f) { return f.Size * f.FontFamily.GetCellAscent(f.Style) / f.FontFamily.GetEmHeight(f.Style); }

		private float descent(Font f) { return f.Size * f.FontFamily.GetCellDescent(f.Style) / f.FontFamily.GetEmHeight(f.Style); }

		private static bool isRootPiece(string s) { return s.Length == 1 && s[0] >= '\uf100' && s[0] <= '\uf141'; }

		/// <summary>Root pieces U+F100+k and U+F120+k are k * 2 pixels taller than the plain sign.</summary>
		private int rootPieceHeight(string s)
		{
			int h = getHeight("x");
			return s[0] < '\uf140' ? h + 2 * ((s[0] - 0xf100) % 32) : h;
		}

		public int getWidth(string str)
		{
			if (isRootPiece(str))
				return str[0] == '\uf141' ? 1 : str[0] == '\uf140' ? getLength(0.2) : getLength(0.8);
			float w = 0;
			fontHelper.beginIterateFont(style, str);
			while (fontHelper.nextIterateFont())
				w += g.MeasureString(fontHelper.getIterateString(), getFont(fontHelper.getIterateCurrentFont()), PointF.Empty, format).Width;
			return (int)Math.Ceiling(w);
		}

		public int getHeight(string str)
		{
			if (isRootPiece(str)) return rootPieceHeight(str);
			Font f = getFont(fontHelper.computeFont(style, str.Length > 0 ? str[0] : 'x'));
			return (int)Math.Ceiling(ascent(f) + descent(f));
		}

		public int getBaseline(string str)
		{
			if (isRootPiece(str)) return rootPieceHeight(str) - getLength(0.1);
			return (int)Math.Round(ascent(getFont(fontHelper.computeFont(style, str.Length > 0 ? str[0] : 'x'))));
		}

		/// <summary>Draws t with its left at x and its baseline at y + b.</summary>
		public void drawText(int id, string t, int x, int y, int b)
		{
			using (SolidBrush brush = new SolidBrush(Color.FromArgb(255, Color.FromArgb(color))))
			{
				if (isRootPiece(t))
				{
					drawRootPiece(t, ox + x, oy + y + b - getBaseline(t));
					return;
				}
				float px = ox + x;
				fontHelper.beginIterateFont(style, t);
				while (fontHelper.nextIterateFont())
				{
					string s = fontHelper.getIterateString();
					Font f = getFont(fontHelper.getIterateCurrentFont());
					g.DrawString(s, f, brush, px, oy + y + b - ascent(f), format);
					px += g.MeasureString(s, f, PointF.Empty, format).Width;
				}
			}
		}

		private void drawRootPiece(string t, int x, int top)
		{
			int w = getWidth(t), h = getHeight(t);
			using (Pen pen = new Pen(Color.FromArgb(255, Color.FromArgb(color)), Math.Max(1f, getSize() / 16f)))
			{
				if (t[0] == '\uf141') g.DrawLine(pen, x, top, x, top + h);
				else if (t[0] == '\uf140') g.DrawLine(pen, x, top + getBaseline(t), x + w, top + getBaseline(t));
				else
				{
					// Tick (plain sign only), down stroke to the bottom, long stroke up to the top right.
					PointF[] p = {
						new PointF(x + 0.05f * w, top + h - 0.45f * getHeight("x")),
						new PointF(x + 0.25f * w, top + h - 0.55f * getHeight("x")),
						new PointF(x + 0.5f * w, top + h - 1),
						new PointF(x + w, top)
					};
					if (t[0] >= '\uf120') p = new PointF[] { p[1], p[2], p[3] };
					g.DrawLines(pen, p);
				}
			}
		}

		public void drawHorizontalLine(int id, int x, int y, int w)
		{
			using (SolidBrush brush = new SolidBrush(Color.FromArgb(255, Color.FromArgb(color))))
				g.FillRectangle(brush, ox + x, oy + y, w, 1);
		}

		public void drawVerticalLine(int id, int x, int y, int h)
		{
			using (SolidBrush brush = new SolidBrush(Color.FromArgb(255, Color.FromArgb(color))))
				g.FillRectangle(brush, ox + x, oy + y, 1, h);
		}

		public void drawLine(int x1, int y1, int x2, int y2)
		{
			using (Pen pen = new Pen(Color.FromArgb(255, Color.FromArgb(color))))
				g.DrawLine(pen, ox + x1, oy + y1, ox + x2, oy + y2);
		}
	}
}
