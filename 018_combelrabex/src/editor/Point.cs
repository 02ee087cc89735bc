/*
 * Plain mutable pair of integer coordinates, filled by newPoint0.
 */
namespace com.belrabex.editor
{
	public class Point
	{
		public int x;
		public int y;

		public static Point newPoint0 (int x, int y)
		{
			Point point = new Point();
			point.x = x;
			point.y = y;
			return point;
		}
	}
}
