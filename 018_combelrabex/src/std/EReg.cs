using System;
using System.Text.RegularExpressions;
using com.belrabex.std;

namespace com.belrabex.std {
	public class EReg {
		private Regex regex;

		public EReg(string pattern) {
			regex = new Regex(pattern);
		}
		
		public EReg(string pattern, string opts) {
			regex = new Regex(pattern);
		}

		/// <summary>
		/// True only when the first match starts at 0 and covers the whole string. Pattern "a" on
		/// "ab" gives false.
		/// </summary>
		public bool match(string str) {
			Match m = regex.Match(str);
			return m.Success && m.Value.Length == str.Length;
		}
		
		public String replace(string s, string by) {
			return regex.Replace(s, by);
		}
	}
}
