/*
 * Plain mutable integer rectangle; newRectangle0 sets position and size in one call.
 */
namespace com.belrabex.editor
{
	public class Rectangle
	{
		public int x;
		public int y;
		public int width;
		public int height;

		public static Rectangle newRectangle0 (int x, int y, int width, int height)
		{
			Rectangle rectangle = new Rectangle();
			rectangle.x = x;
			rectangle.y = y;
			rectangle.width = width;
			rectangle.height = height;
			return rectangle;
		}
	}
}
