/*
 * Keeps a table mapping ranges [a, b] to ranges [c, d] and answers lookups in either direction:
 * getOutter maps a first-kind range to a second-kind one, getInverse the reverse. Left ends and
 * right ends are stored as separate pair lists and searched independently.
 */
namespace com.belrabex.tokens
{
	using com.belrabex.std;
	using System;
	
	public class PositionsMap
	{
		
		private com.belrabex.std.Array<object> rangePos = new com.belrabex.std.Array<object>();
		
		private com.belrabex.std.Array<object> leftPos = new com.belrabex.std.Array<object>();
		
		private com.belrabex.std.Array<object> rightPos = new com.belrabex.std.Array<object>();
		
		/// <summary>
		/// max0 is the largest a or b added and max1 the largest c or d; they bound the scan for a
		/// right end.
		/// </summary>
		private long max0 = System.Int64.MinValue;
		
		private long max1 = System.Int64.MinValue;
		
		public PositionsMap()
		{
		}
		
		public void add(long a, long b, long c, long d)
		{
            long[] range;
            range = new long[] { a, b, c, d };
			rangePos.push(range);
			add(leftPos, a, c);
			add(rightPos, b, d);
		}
		
		private void add(com.belrabex.std.Array<object> vec, long a, long b)
		{
            vec.push(new long[] { a, b });
			max0 = Math.Max(a, max0);
			max1 = Math.Max(b, max1);
		}
		
		public long[] getOutter(long c, long d)
		{
			return get(c, d, false);
		}
		
		public long[] getInverse(long c, long d)
		{
			return get(c, d, true);
		}
		
		/// <summary>
		/// Maps a range through the table: left ends are found from a going up, right ends from b
		/// going down. If only one end matches it is used for both. If nothing matches the result
		/// is [0, max], and it is always returned in order. An empty map gives [0, 0].
		/// </summary>
		public long[] get(long a, long b, bool inv)
		{
			if (a > b)
				return get(b, a, inv);
			if (leftPos.Length == 0)
				return new long[2];
			long c =  - 1, d =  - 1;
			// The left end scans keys from a down to 0 for the smallest match, the right end from
			// b toward the maximum for the largest; each list falls back to the other. After
			// add(0,1,5,9) and add(1,2,10,12), get(1,2,false) gives c = 10 from left pair (1,10)
			// and d = 12 from right pair (2,12).
			c = find(leftPos, a, 0, inv, false);
			if (c < 0)
				c = find(rightPos, a, 0, inv, false);
			d = find(rightPos, b, inv?max1:max0, inv, true);
			
			if (d < 0)
				d = find(leftPos, b, inv?max1:max0, inv, true);
			
			if (c < 0 && d >= 0)
				c = d;
			if (d < 0 && c >= 0)
				d = c;
			if (c < 0 && d < 0)
			{
				c = 0;
				d = inv?max1:max0;
			}
            if (c <= d)
                return new long[] { c, d };
            return new long[] { d, c };
		}
		
		private long find(com.belrabex.std.Array<object> vec, long a, long b, bool inv, bool max)
		{
			long M = initMaxMin(max), m;
			int d;
			bool pos;
			if (a < b)
			{
				d = 1;
				pos = true;
			}
			else
			{
				d = - 1;
				pos = false;
			}
			for (long i = a;(pos && i <= b) || ((!pos) && i >= b);i += d)
			{
				// The scan stops at the first key with any match, so the nearest key wins; if no
				// key matches, the result is -1.
				m = get(vec, i, inv, max);
				if (m >= 0)
				{
					M = maxMin(m, M, max);
				}
				long r = returnMaxMin(M);
				if (r >= 0)
					return r;
			}
			return returnMaxMin(M);
		}
		
		private long get(com.belrabex.std.Array<object> vec, long x, bool inv, bool max)
		{
			long result = initMaxMin(max);
			int len = vec.Length;
			int i0, i1;
			if (!inv)
			{
				i0 = 0;
				i1 = 1;
			}
			else
			{
				i0 = 1;
				i1 = 0;
			}
			for (int i = 0; i < len; i++)
			{
                long[] t = (long[])vec.get(i);
				// inv swaps which element of a pair is the key and which is the answer.
				if (t[i0] == x)
					result = maxMin(result, t[i1], max);
			}
			return returnMaxMin(result);
		}
		
		private long maxMin(long a, long b, bool max)
		{
			if (max)
				return Math.Max(a, b);
			return Math.Min(a, b);
		}
		
		private long initMaxMin(bool max)
		{
            return max ? long.MinValue : long.MaxValue;
		}
		
		private long returnMaxMin(long M)
		{
            // Both starting sentinels and any negative value read as no match, giving -1.
            if ((M < 0) || (M == long.MaxValue))
                return -1;
			return M;
		}
	}
}
