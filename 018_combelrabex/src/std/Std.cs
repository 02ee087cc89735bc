/*
 * Static helpers for slicing, splitting, parsing and checking numbers, character codes,
 * environment access and random numbers, mostly thin calls into the .NET library.
 */
using System;
using System.Globalization;
using com.belrabex.std;

namespace com.belrabex.std
{
	public class Std {
		/// <summary>
		/// Both trace overloads do nothing.
		/// </summary>
		public static void trace(object str) {
		}
		
		public static void trace(int x) {
			
		}

		/// <summary>
		/// True only for the exact runtime type, so a subclass instance checked against its base
		/// Type gives false.
		/// </summary>
		public static bool Is(object o, object cls) {
			return o.GetType().Equals(cls);
		}
		
		public static String substr(String text, int x0, int length) {
			return text.Substring(x0, length);
		}
		
		public static String substr(String text, int x0) {
			return text.Substring(x0);
		}
		
		public static Array<string> Split(string text, string delimitator) {
			return split(text, delimitator);
		}
		public static Array<string> split(string text, string delimitator) {
			// Splits on the delimiter's first character only: split("a,b;c", ",;") gives "a" and
			// "b;c"; an empty delimiter throws.
			return new Array<string>(text.Split(delimitator.ToCharArray()[0]));
		}
		
		public static int parseInt(String number) {
			// Only a lowercase 0x prefix selects hexadecimal: "0x1F" gives 31, while "0X1F" goes
			// to decimal parsing and throws.
			if (StringTools.StartsWith(number, "0x")) {
				number = number.Substring(2);
				return Int32.Parse(number, NumberStyles.HexNumber);
			} else {
				return Int32.Parse(number);
			}
		}
		
		public static String fromCharCode(int c) {
			return "" + (char)c;
		}
		
		public static int charCodeAt(String str, int i) {
			return str[i];
		}
		
		public static void copyInto(Array<object> array, object[] cs)
		{
			array.copyInto(cs);
		}
		
		public static String getProperty(String str)
		{
			return Environment.GetEnvironmentVariable(str);
		}
		
		public static string getStackTrace (Exception ex)
		{
			String st = "";
			
			// Walks the InnerException chain, appending each message and stack trace, outermost
			// first.
			do {
				st = st + ex.Message + "\r\n";
				st = st + ex.StackTrace + "\r\n";
				ex = ex.InnerException;
			} while (ex != null);

			return st;
		}
		
		public static bool isInteger(string str) {
			int n;
			return Int32.TryParse(str, out n);
		}
		
		public static bool isFloating(string str) {
			double n;
			return Double.TryParse(str, out n);
		}

		/// <summary>
		/// A letter or underscore may start an identifier; digits are allowed only after it.
		/// </summary>
		public static bool isIdentifierStart(char c) {
			return Character.isLetter(c) || c == '_';
		}

		public static bool isIdentifierPart(char c) {
			return isIdentifierStart(c) || Character.isDigit(c);
		}

		public static void exit(int n) {
			Environment.Exit(n);
		}

		public static double parseFloat(string s) {
			return double.Parse(s);
		}

		/// <summary>
		/// Created on the first call and then reused; random(6) returns 0 to 5.
		/// </summary>
		private static Random r;
		public static int random(int x) {
			if (r == null) r = new Random();
			return r.Next(x);
		}
	}
}
