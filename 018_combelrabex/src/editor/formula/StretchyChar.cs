using System;
using com.belrabex.common;
using com.belrabex.javaEditor;
using com.belrabex.std;

namespace com.belrabex.editor.formula
{
	/// <summary>
	/// This class manages the shape of scalable symbols such
	/// as parenthesis or the square root.
	/// </summary>
	public class StretchyChar
	{
		/// <summary>
		/// Set this flag to use the round function.
		/// </summary>
		public const int ROUND = 0;
		
		/// <summary>
		/// Set this flag to use the floor function
		/// </summary>
		public const int FLOOR = 1;

		/// <summary>
		/// Set this flag to use the ceil function.
		/// </summary>
		public const int CEIL = 2;
		
		/// <summary>
		/// The UNICODE characters that can be stretched
		/// </summary>
		private static int[][] verticals =
		{
			new int[]{WCharacter.ROUND_BRACKET_LEFT, 
				'\u239b', '\u239c', '\u239d', 0},
			new int[]{WCharacter.ROUND_BRACKET_RIGHT, 
				'\u239e', '\u239f', '\u23a0', 0},
			new int[]{WCharacter.SQUARE_BRACKET_LEFT, 
				'\u23a1', '\u23a2', '\u23a3', 0},
			new int[]{WCharacter.SQUARE_BRACKET_RIGHT, 
				'\u23a4', '\u23a5', '\u23a6', 0},
			new int[]{WCharacter.CURLY_BRACKET_LEFT,
				'\u23a7', '\u23aa', '\u23a9', '\u23a8'},
			new int[]{WCharacter.CURLY_BRACKET_RIGHT,
				'\u23ab', '\u23ae', '\u23ad', '\u23ac'},
			new int[]{WCharacter.VERTICAL_BAR, 0, 124, 0, 0}
		};
		
		private static int[][] horizontals =
		{
			new int[]{WCharacter.CURLY_BRACKET_TOP, 
				'\uf302', '\u23af', '\uf303', '\uf305'},
			new int[]{WCharacter.CURLY_BRACKET_BOTTOM, 
				'\uf300', '\u23af', '\uf301', '\uf304'},
			new int[]{WCharacter.LEFTWARDS_ARROW, 
				'\uf201', '\u23af', 0, 0},
			new int[]{WCharacter.RIGHTWARDS_ARROW, 
				0, '\u23af', '\uf200', 0},
			new int[]{WCharacter.LEFTRIGHT_ARROW, 
				'\uf201', '\u23af', '\uf200', 0}
		};
		/// <summary>
		/// Compute the height of the id <code>c</code> with the default styles given in gc.
		/// </summary>
		/// <param name="c">The character.</param>
		/// <param name="width">The desired width.</param>
		/// <param name="height">The desired height.</param>
		public int getFitHeight(GraphicsContext gc, int width, int height, int c, int mode)
		{
			if (c==WCharacter.ROOT)
            {
				return getRootHeight(gc, height, mode);
            } 
			else 
			{
				for (int i = 0; i < verticals.Length; i++)
				{
				    if (c == verticals[i][0])return getVerticalStretchyHeight(gc, verticals[i], height, mode);
				}
				return height;
			}
		}
		
		public int getFitWidth(GraphicsContext gc, int width, int height, int c, int mode)
		{
			//For now all horizontal stretchies have fixed width
			return width;
		}

		public int getWidth(GraphicsContext gc, int c, int width, int height)
		{
			for (int i = 0; i < verticals.Length; i++)
			{
				if (verticals[i][0] == c) return getVerticalStretchyWidth(gc, verticals[i], width, height);
			}
			return width;
		}
		/// <summary>
		/// Draws the character trying to fit dimensions <code>width</code> x <code>height</code> to position
		/// <code>(x, y, baseline)</code>. Implemented for chars in verticals.
		/// </summary>
		/// <param name="gc">The graphics context where you draw.</param>
		/// <param name="c">The character to draw.</param>
		/// <param name="x">The x position.</param>
		/// <param name="y">The y position.</param>
		/// <param name="baseline">The baseline.</param>
		public void draw(GraphicsContext gc, int c, int x, int y, int baseline, int width, int height)
        {
			BoxStyleInterface oldStyle = gc.getStyle();
			BoxStyle newStyle = BoxStyle.newBoxStyle(oldStyle);
			newStyle.setFlag(BoxStyle.ITALIC_FLAG, false);
			gc.setStyle(newStyle);
			
			if (c==WCharacter.ROOT)
            {
				drawRoot(gc, x, y, baseline, width, height);
				gc.setStyle(oldStyle);
			} 
			else 
			{
				for (int i = 0; i < verticals.Length; i++)
				{
					if (verticals[i][0]==c)
					{
						drawVerticalStretchy(gc,verticals[i],x,y,baseline,height);
						gc.setBracketsSmaller(false);
						gc.setStyle(oldStyle);
						return;
					}
				}
				gc.drawText(0, Std.fromCharCode(c), x, y, baseline);
                gc.setStyle(oldStyle);
			}
		}

		/// <summary>
		/// returns the width of the stretchy character <code>c</code> when drawn in fonts with size
		/// defined by <code>width, height</code>
		/// </summary>
		/// <param name="gc">The Graphics Context</param>
		/// <param name="chars">The UNICODE character.</param>
		/// <param name="width">The width of the box containing the stretchy character.</param>
		/// <param name="height">The height of the box containing the stretchy character.</param>
		private int getVerticalStretchyWidth(GraphicsContext gc, int[] chars, int width, int height)
		{
			setBracketsFont(gc, chars[2], height);
			int width1 = WInteger.max(
				WInteger.max(getPieceWidth(gc, chars[1]), getPieceWidth(gc, chars[2])),
				WInteger.max(getPieceWidth(gc, chars[3]), getPieceWidth(gc, chars[4])));
			return width1 + 2 * gc.getLength(0.1); 
		}

        /// <summary>
		/// Draw an horizontal stretchy character
		/// </summary>
		/// <param name="gc">The Graphics Context.</param>
		/// <param name="chars">The UNICODE character.</param>
		/// <param name="x">The x x position.</param>
		/// <param name="y">The y position.</param>
		/// <param name="baseline">The baseline position.</param>
		/// <param name="width">The width.</param>
		private void drawHorizontalStretchy(GraphicsContext gc, int[] chars, int x, int y, int baseline, int width)
		{
			int width1 = getPieceWidth(gc, chars[1]);
		    int width2 = getPieceWidth(gc, chars[2]);
		    int width3 = getPieceWidth(gc, chars[3]);
		    int width4 = getPieceWidth(gc, chars[4]);

		    int n = 0;
		    int n1 = 0, n2 = 0;

		    if (chars[4] == 0)
		    {
			    n = (int)System.Math.Floor(1d * (width-width1-width3)/width2);
		    }
		    else
		    {
			    n1 = (int)System.Math.Floor((width/2d-width1-width4/2d)/width2);
			    n2 = (int)System.Math.Floor((width/2d-width3-width4/2d)/width2);
			    n = n1+n2;
		    }

		    int actualWidth = width1+width3+width4+n*width2;
        	
		    x+=(int)System.Math.Floor(1d*(width-actualWidth)/2);

		    if (chars[1]!=0)
		    {
			    repeatHorizontal(gc, chars[1], 1, x, y);
			    x+=width1;
		    }

		    if (chars[4]==0)
		    {
			    repeatHorizontal(gc, chars[2], n, x, y);
			    x+=n*width2;
		    }
		    else
		    {
			    repeatHorizontal(gc, chars[2], n1, x, y);
			    x+=n1*width2;
			    repeatHorizontal(gc, chars[4], 1, x, y);
			    x+=width4;
			    repeatHorizontal(gc, chars[2], n2, x, y);
			    x+=n2*width2;
		    }

		    if (chars[3]!=0)
		    {
			    repeatHorizontal(gc, chars[3], 1, x, y);
			    x+=width3;
		    }
        }

		 private void drawVerticalStretchy(GraphicsContext gc, int[] chars, int x, int y, int baseline, int height)
		{
			setBracketsFont(gc, chars[2], height);
			int height1 = getPieceHeight(gc, chars[1]);
			int height2 = getPieceHeight(gc, chars[2]);
			int height3 = getPieceHeight(gc, chars[3]);
			int height4 = getPieceHeight(gc, chars[4]);
			
			int n = 0, n1 = 0, n2 = 0;
			
			if (chars[4]==0)
			{
				n = (int)System.Math.Floor(1d * (height-height1-height3)/height2);
			}
			else
			{
				n1 = (int)System.Math.Floor((height/2d-height1-height4/2d)/height2);
				n2 = (int)System.Math.Floor((height/2d-height3-height4/2d)/height2);
				n = n1+n2;
			}
			
			int actualHeight = height1+height3+height4+n*height2;
			
			y=y+(int)System.Math.Round((height-actualHeight)*2d/3d);
			
			x+=gc.getLength(0.1);
			if (chars[4] == '\u23a8')
				x+=gc.getLength(0.1);
			
			if (chars[1]!=0)
			{
				repeatVertical(gc, chars[1], 1, x, y);
				y+=height1;
			}
			
			if (chars[4]==0)
			{
				repeatVertical(gc, chars[2], n, x, y);
				y+=n*height2;
			}
			else
			{
				repeatVertical(gc, chars[2], n1, x, y);
				y+=n1*height2;
				repeatVertical(gc, chars[4], 1, x, y);
				y+=height4;
				repeatVertical(gc, chars[2], n2, x, y);
				y+=n2*height2;
			}
			
			if (chars[3]!=0)
			{
				repeatVertical(gc, chars[3], 1, x, y);
				y+=height3;
			}	
		}

		private void setBracketsFont(GraphicsContext gc, int c, int height)
        {
			gc.setBracketsSmaller(false);
			if (height / getPieceHeight(gc, c) < 3)
            {
				gc.setBracketsSmaller(true);
            }
        }

		private int getPieceHeight(GraphicsContext gc, int pieceChar)
		{
			return (pieceChar==0 ? 0 : gc.getHeight(Std.fromCharCode(pieceChar)));
		}

		private int getPieceWidth(GraphicsContext gc, int pieceChar)
		{
			int width;
			if (pieceChar==0)
			{
				width=0;
			}
			else
			{
				width=gc.getWidth(Std.fromCharCode(pieceChar));
                if (pieceChar == '\u23a8' || pieceChar == '\u23ac')
                    width += gc.getLength(0.1);
			}
			
			return width;
		}
		
        private int getRootHeight(GraphicsContext gc, int height, int mode)
		{
			int charheight = gc.getHeight(Std.fromCharCode(WCharacter.ROOT));
            int numberOfPieces = 2;
            double desiredHeightOfPieces = System.Math.Max(1d * (height - charheight) / numberOfPieces, 0);
            int extraPieces = 0;
            if (mode == ROUND)
            {
                extraPieces = (int)System.Math.Round(desiredHeightOfPieces);
            }
            else if (mode == FLOOR)
            {
                extraPieces = (int)System.Math.Floor(desiredHeightOfPieces);
            }
            else if (mode == CEIL)
            {
                extraPieces = (int)System.Math.Ceiling(desiredHeightOfPieces);
            }

			return  charheight + extraPieces * numberOfPieces;
		}

		private int getVerticalStretchyHeight(GraphicsContext gc, int[] c, int height, int mode)
		{
			return height;
		}

        /// <summary>
        /// Draw a square root.
        /// </summary>
        /// <param name="gc">The graphics context where you draw.</param>
        /// <param name="x">The x position.</param>
        /// <param name="y">The y position.</param>
        /// <param name="baseline">The baseline.</param>
        /// <param name="width">The width.</param>
        /// <param name="height">The height.</param>
        private void drawRoot(GraphicsContext gc, int x, int y, int baseline, int width, int height)
		{
			int c;
			c=WCharacter.ROOT;
			String cString=Std.fromCharCode(c);

			// 1)draw first character. Width of 1. char + ___
			int tailWidth = width - gc.getWidth(cString);
			int c2 = (tailWidth > 0) ? WCharacter.ROOT_NO_TAIL : c; 
			int cHeight = gc.getHeight(cString); 
			int numberOfPieces = 2;
			int extraStretchyHeight =(height - cHeight);
			bool extraLine=false;
            if (extraStretchyHeight > 0)
            {
				//cap pieces, for small roots.
			    if (System.Math.Round((float)extraStretchyHeight/(float) numberOfPieces) < WCharacter.ROOT_VERTICAL - WCharacter.ROOT)
			    {
				    c2 = c2 + (int)System.Math.Round((float)extraStretchyHeight/(float)numberOfPieces);
			    }
			    else
			    {
				    c2 = c2 + WCharacter.ROOT_VERTICAL - WCharacter.ROOT;
				    extraLine=true;
			    }
            }
			
			// 2) draw tail
			if (tailWidth > 0)
			{
				int left = gc.getLength(0.1);
				int tailY = (int) System.Math.Floor(height-gc.getHeight(Std.fromCharCode(c2))*0.4);
				int tail = tailWidth + (int)System.Math.Round(1.25*left);
				int auxWidth = gc.getWidth(Std.fromCharCode(WCharacter.ROOT_LEFT_TAIL));
				int n = (int) System.Math.Floor (1d*tail/auxWidth);
				int newTail=n*auxWidth;
				repeatHorizontal(gc, WCharacter.ROOT_LEFT_TAIL, n, x+((tail-newTail)), y+tailY-gc.getBaseline(Std.fromCharCode(WCharacter.ROOT_LEFT_TAIL)));
			}
			
			// 3) draw extra line
			if (extraLine)
			{
				drawVertical(gc, WCharacter.ROOT_VERTICAL_LINE, height, x+width-1, y, gc.getBaseline(Std.fromCharCode(WCharacter.ROOT_VERTICAL_LINE) ));
			}
			

			// 4) draw first last character!
			gc.drawText(1, Std.fromCharCode(c2), x+tailWidth, y, baseline);
		}

		private void repeatHorizontal(GraphicsContext gc, int c, int n, int x, int y)
		{
			String s = Std.fromCharCode(c);
			int baseline = gc.getBaseline(s);
			int w = gc.getWidth(s);
			for (int i=0; i<n; i++)
			{
				gc.drawText(i, s, x, y, baseline);
				x += w;
			}
		}

		private void repeatVertical(GraphicsContext gc, int c, int n, int x, int y)
		{
			String s = Std.fromCharCode(c);
			int baseline = gc.getBaseline(s);
			int h = gc.getHeight(s);
			for (int i=0; i<n; i++)
			{
				gc.drawText(i, s, x, y, baseline);
				y += h;
			}
		}

		private void drawVertical(GraphicsContext gc, int c, int height, int x, int y, int baseline)
		{
			String s = Std.fromCharCode(c);
			int h = gc.getHeight(s);
			int offset = 0;
			while (offset + h <= height)
			{
				gc.drawText(0, s, x, y + offset, baseline);
				offset += h;
			}
			gc.drawVerticalLine(0, x, y + offset, height - offset);
		}

		public bool canStretch(int c)
		{
			if (c == WCharacter.ROOT) return true;
			for (int i = 0; i < verticals.Length; i++)
			{
				if (c == verticals[i][0]) return true;
			}
			return false;
		}
	}
}
