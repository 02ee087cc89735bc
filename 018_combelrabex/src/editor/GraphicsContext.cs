/*
 * Abstract drawing surface for the editor: it draws text and lines, measures strings, and holds a
 * current color and style that callers can read and replace.
 */
using System;

namespace com.belrabex.editor
{
    public interface GraphicsContext {

		/// <summary>
		/// Pairs with endTranslate, which takes the same x, y, width and height.
		/// </summary>
		void beginTranslate(int x, int y, 
								int width, int height);
		
		void drawText(int id, String t, int x, int y, int b);
		
		void drawHorizontalLine(int id, int x, int y, int w);
		
		void drawVerticalLine(int id, int x, int y, int h);
		
		void drawLine(int x1, int y1, int x2, int y2);
		
		void endTranslate(int x, int y, 
				int width, int height);
		
		int getBaseline(String str);
		
		int getColor();
		
		int getHeight(String str);
		
		int getLength(double x);
		
		int getMiddle();
		
		com.belrabex.editor.BoxStyleInterface getStyle();
		
		int getWidth(String str);
		
		void setBracketsSmaller(bool b);
		
		void setColor(int c);
		void setStyle(com.belrabex.editor.BoxStyleInterface s);
	}
}
