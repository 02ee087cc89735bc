/*
 * Walks the whole string once in the constructor and records a line and column at each '<' and
 * '>', so getLocation(n, begin) can read entry 2n or 2n+1 of those records; lines start at 1,
 * columns at 0.
 */
using com.belrabex.std;
namespace com.belrabex.tokens
{
	public class LineCounter
	{
		private int line;
		private int column;
		private int i;
		private int n;
		private System.String str;
		
		private com.belrabex.std.Array<object> vec = new com.belrabex.std.Array<object>();
		
		private int d =  - 1;
		
		public LineCounter(System.String str)
		{
			this.str = str;
			line = 1;
			i = 0;
			n = str.Length;
			while (i < n)
			{
				read();
				i++;
			}
		}
		
		public int read0()
		{
			if (i < n)
				return str[i];
			return  - 1;
		}
		
		public int read()
		{
			int c = read0();
			// The column is stored before this character is counted: in "<a>" the '<' stores [1,0]
			// and the '>' stores [1,3].
			if (c == '<')
			{
                vec.push(new int[]{ line, column });
			}
			
			if (c == '>')
			{
				if (d == '/')
				{
					object o = vec.peek();
                    vec.push(new int[]{ line, column + 1 });
					vec.push(o);
				}
				
				if (d == '?')
				{
				}
				
				else
				{
                    vec.push(new int[] { line, column + 1 });
				}
			}
			
			if (c == '?' && d == '<')
			{
				vec.clear();
			}
			
			if (c == '\n')
			{
				// A '\n' directly after '\r' adds no line, so CRLF counts once.
				if (!(d == '\r'))
				{
					d = c;
					newLine();
				}
				else
					d = 0;
			}
			
			else if (c == '\r')
			{
				d = c;
				if (!(d == '\n'))
				{
					d = c;
					newLine();
				}
				else
					d = 0;
			}
			else
			{
				column++;
				d = c;
			}
			
			return c;
		}
		
		private void newLine()
		{
			line++;
			column = 0;
		}
		
		public int[] getLocation(int n, bool begin)
		{
            return getLocation(2 * n + (begin ? 0 : 1));
		}
		
		private int[] getLocation(int n)
		{
            // Indices out of range give [-1, -1].
            if (n < 0 || n >= vec.length)
                return new int[] { - 1, - 1 };
            return (int[])vec.get(n);
		}
	}
}
