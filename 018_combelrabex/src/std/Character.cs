/*
 * Letter and digit tests taking int codes, each cast to char before the Char check.
 */
using System;

namespace com.belrabex.std
{
	public class Character {
		
		public static bool isLetter(int c) {
			return Char.IsLetter((char) c);
		}
		public static bool isDigit(int c) {
			return Char.IsDigit((char) c);
		}
	}
}
