/*
 * StringBuilder wrapper whose toString and ToString both return the collected text.
 */
using System;
using System.Text;

namespace com.belrabex.std
{
	public class StringBuf {
		
		private StringBuilder sb;
		public StringBuf () {
			sb = new StringBuilder();
		}
		
		public void add (object o) {
			sb.Append(o);
		}
		
		/// <summary>
		/// Appends the int as one UTF-16 char; the cast keeps only its low 16 bits.
		/// </summary>
		public void addChar(int c) {
			sb.Append((char) c);
		}

		/// <summary>
		/// Appends len characters of s from pos, so addSub("abcdef", 2, 3) adds "cde".
		/// </summary>
		public void addSub(String s, int pos, int len) {
			sb.Append(s, pos, len);
		}
		
		public String toString () {
			return sb.ToString();
		}
		
		public override string ToString ()
		{
			return sb.ToString();
		}
		
		public int Length {
			get { return sb.Length; }
		}
	}
}
