/*
 * Maps a token value to the grammar category ids it may belong to. init caches the ids of the
 * special categories variable, integer, floating, empty and any for one grammar. getCategories
 * then combines the token's terminal id with a numeric category and, when the grammar has an any
 * category, appends it. The returned arrays are shared buffers, so each call overwrites the result
 * of the previous one.
 */
using System;
using Std = com.belrabex.std.Std;
using EReg = com.belrabex.std.EReg;


namespace com.belrabex.chartparsing {
	
	public class CategoryChooser{
		
		public Grammar grammar;
		
		public int variable;
		
		public int integer;
		
		public int floating;
		
		public int empty;
		
		public int any;
		/// <summary>
		/// Reused result buffers sized 1, 2 and 3; a caller that keeps a result must copy it before
		/// calling again.
		/// </summary>
		private int[] singleCat = new int[1];
		private int[] pairCat = new int[2];
		private int[] ternCat = new int[3];
		
		/// <summary>
		/// When any is -1 the any slot is left out; otherwise it is appended, e.g. cat1 = 3, cat2 =
		/// 5, any = 7 gives {3, 5, 7}.
		/// </summary>
		public int[] pairCategory(int cat1, int cat2) {
			if(any != -1){
				ternCat[0] = cat1;
				ternCat[1] = cat2;
				ternCat[2] = any;
				return ternCat;
			}
			pairCat[0] = cat1;
			pairCat[1] = cat2;
			return pairCat;
		}
		
		
		public int[] singleCategory(int cat1) {
			if(any != -1){
				pairCat[0] = cat1;
				pairCat[1] = any;
				return pairCat;
			}
			singleCat[0] = cat1;
			return singleCat;
		}
		
		
		public int[] nullCategory() {
			if(any != -1){
				singleCat[0] = any;
				return singleCat;
			}
			return null;
		}
		
		
		public void  init(Grammar g) {
			// Re-reads the special ids only when a different grammar object arrives, so repeated
			// calls with one grammar cost nothing.
			if(grammar == null || !(grammar == g)) {
				variable = g.getCategoryByName("variable");
				integer = g.getCategoryByName("integer");
				floating = g.getCategoryByName("floating");
				empty = g.getCategoryByName("empty");
				any = g.getCategoryByName("any");
				grammar = g;
			}
		}
		
		public virtual int[] getCategories(object t, Grammar g) {
			init(g);
			int cat = - 1;
			bool asInt = false;
			bool asDouble = false;
			// The literal words variable, integer and floating map to the variable category rather
			// than to a terminal.
			if (t.Equals("variable") || t.Equals("integer") || t.Equals("floating"))
				cat = variable;
			else
				cat = g.getTerminalByValue(t);
			if (t is string) {
				string str = (string) t;
				asInt = isInteger(str);
				asDouble = isFloating(str);
			}
			if (t is double)
				asDouble = true;
			if (t is int)
				asInt = true;
			// A numeric token that also matches a terminal gets both ids, numeric category first;
			// e.g. "12" matching terminal 40 gives {integer, 40}. An unmatched non-numeric string
			// falls back to variable.
			if (asInt && integer != - 1) {
				if (cat < 0)
					cat = integer;
				else
					return pairCategory(integer, cat);
			}
			else if (asDouble && floating != - 1) {
				if (cat < 0)
					cat = floating;
				else
					return pairCategory(floating, cat);
			}
			else if (cat < 0 && t is string) {
				cat = variable;
			}
			if (!(cat < 0))
				return singleCategory(cat);
			// Nothing matched, so the result is just the any category, or null when the grammar
			// has none.
			return nullCategory();
		}
		
	   public static bool isFloating(string str) {
			if (Std.isFloating(str))
				return true;
			else
				return isOmegaDouble(str);
		}
		
		public static bool isInteger(string str) {
			return Std.isInteger(str);
		}
		
		/// <summary>
		/// Accepts a decimal with a point and an optional exponent written as *10^ followed by a
		/// signed integer, optionally parenthesised, e.g. 1.5*10^(-3) or 2.*10^4.
		/// </summary>
		static EReg e1 = new EReg("^-?[0-9]+\\.[0-9]*(\\*10\\^(\\([\\+\\-]?[0-9]+\\)|[\\+\\-]?[0-9]+))?$");
		
		private static bool isOmegaDouble(string str) {
			return e1.match(str);
		}
	}
}
