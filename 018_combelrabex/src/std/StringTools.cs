/*
 * String helpers: ordinal prefix and suffix checks, plain replace and trim, and URL encoding.
 */
using System;
using System.Text;
using System.Resources;
using System.Web;

namespace com.belrabex.std
{
////////////
// Package: com.belrabex.std.StringTools
////////////
	public class StringTools
	{
		
		public static string replace(string text, string target, string replacement) {
			return text.Replace(target, replacement);
		}

		/// <summary>
		/// Ordinal comparison, so the result does not depend on the current culture.
		/// </summary>
		public static bool StartsWith (string s, string start)
		{
			return s.StartsWith(start, StringComparison.Ordinal);
		}
		
		public static bool EndsWith (string s, string ends)
		{
			return s.EndsWith(ends, StringComparison.Ordinal);
		}

		public static String urlEncode (String s)
		{
			// Spaces become + and non-ASCII characters become percent-encoded UTF-8 bytes, so "a
			// b" becomes "a+b".
			return HttpUtility.UrlEncode(s, Encoding.UTF8);
		}
        public static string Trim(string s)
        {
            return s.Trim();
        }
	}
}
