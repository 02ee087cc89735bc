/*
 * Regex wrapper whose options string turns on case-insensitive matching with i and replace-all
 * with g.
 */
using System;
using System.Text.RegularExpressions;
using com.belrabex.std;

namespace com.belrabex.std {
	public class EReg {
		private Regex regex;
		/// <summary>
		/// Stays true for the one-argument constructor, so replace changes every match; the
		/// two-argument constructor sets it only when opts contains g.
		/// </summary>
		private bool global = true;

		public EReg(string pattern) {
			regex = new Regex(pattern);
		}
		
		public EReg(string pattern, string opts) {
			RegexOptions ro = RegexOptions.None;
			if (opts != null && opts.IndexOf('i') >= 0) ro |= RegexOptions.IgnoreCase;
			global = opts != null && opts.IndexOf('g') >= 0;
			regex = new Regex(pattern, ro);
		}

		public bool match(string str) {
			Match m = regex.Match(str);
			// True only when the first (leftmost) match is as long as the whole string, so a+
			// matches "aaa" but not "baaa".
			return m.Success && m.Value.Length == str.Length;
		}
		
		public String replace(string s, string by) {
			return global ? regex.Replace(s, by) : regex.Replace(s, by, 1);
		}
	}
}
