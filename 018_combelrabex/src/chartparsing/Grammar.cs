/*
 * Stores a grammar as plain arrays of categories, rules and terminals, where rule symbols are ints
 * and a value at or above FIRST_TERMINAL_ID means the terminal at that value minus the offset, so
 * one int range covers both kinds. Lookups scan the arrays linearly. fixDuplicates points rule
 * references to repeated terminal values at the first such terminal. packRules builds
 * ruleByCategory, the rule lists per left-hand category, and needs categories and rules already
 * set.
 */
using System;
using com.belrabex.std;

namespace com.belrabex.chartparsing
{
	public class Grammar
	{
		public Grammar()
		{
		}
				
		/// <summary>
		/// Equals 1073741824; category ids stay below it and a terminal's id is this plus its array
		/// index.
		/// </summary>
		public static int FIRST_TERMINAL_ID = 1 << 30;
		
		public Category[] categories;
		public Rule[] rules;
		public Terminal[] terminal;
		public Rule[][] ruleByCategory;
		
		public int getTerminalByValue(object value) {
			int i;
			int returnTerminalById = -1;
			i = 0;
			while (i < terminal.Length) {
				if (terminal [i].value.Equals (value)) {
					returnTerminalById = i + FIRST_TERMINAL_ID;
					return returnTerminalById;
				}
				i++;
			}
			return returnTerminalById;
		}
		
		/// <summary>
		/// Categories are scanned first, so a category whose name equals a terminal value wins.
		/// Terminals are searched only once the terminal array exists and return their offset id;
		/// -1 means nothing matched.
		/// </summary>
		public int getCategoryByName(string name) {
			int i = 0;
			while (i < categories.Length) {
				if (categories [i].name.Equals (name)) {
					return i;
				}
				i++;
			}
			if (terminal != null) {
				i = 0;
				while (i < terminal.Length) {
					if (terminal [i].value.Equals (name)) {
						return i + FIRST_TERMINAL_ID;
					}
					i++;
				}
			}
			return -1;
		}

		public string ruleToString(int n) {
			if (n >= FIRST_TERMINAL_ID) {
				return "'" + terminal [n - FIRST_TERMINAL_ID] + "'";
			}
			else {
				return categories[n].name;
			}
		}
	
		public bool isTerminalCategory(int n) {
			return n >= FIRST_TERMINAL_ID;
		}
		
		public Terminal getTerminal(int i) {
			return terminal[i - FIRST_TERMINAL_ID];
		}
		
		public void showTerminal() {
			Console.WriteLine("Terminals");
			for (int i=0; i<terminal.Length; i++) {
				Console.WriteLine(i + ": " + terminal[i]);
			}	
		}
			
		public void showCategories() {
			Console.WriteLine("Categories");
			for (int i=0; i<categories.Length; i++) {
				Console.WriteLine(i + ": " + categories[i].name);
			}				
		}
			
		/// <summary>
		/// map[j] holds the index of an earlier terminal with equal value plus one, so zero means
		/// "keep"; once set, an entry is not overwritten, so it names the first terminal with
		/// that value.
		/// </summary>
		public void fixDuplicates() {
			Terminal[] t= terminal;
			int[] map = new int[t.Length];
			int i=0;
			int j;
			while (i<t.Length) {
				j = i + 1;
				while (j<t.Length) {
					if (map[j] == 0 && t[i].value.Equals(t[j].value)) {
						map[j] = i + 1;
					}
					j++;
				}
				i ++;
			}
			
			i=0;
			while (i<rules.Length) {
				Rule r = rules[i];
				j = 0;
				while (j<r.rhs.Length) {
					if (isTerminalCategory(r.rhs[j])) {
						// Example: terminal values a, b, a give map[2] = 1, so a rhs id of
						// FIRST_TERMINAL_ID+2 becomes FIRST_TERMINAL_ID+0; the duplicate entry
						// stays in the terminal array.
						int k = r.rhs[j] - FIRST_TERMINAL_ID;
						if (map[k] > 0) {
							r.rhs[j] = map[k]-1+FIRST_TERMINAL_ID;
						}
					}
					j++;
				}
				i ++;
			}
		}
		
		public virtual void packRules() {
			Array<Array<Rule>> rulesPerCategory = new Array<Array<Rule>>();
			int i = 0;
			
			while (i < categories.Length) {
				rulesPerCategory.push (null);
				i++;
			}
			
			i = 0;
			while (i < rules.Length) {
				Rule rule = rules [i];
				int lhsCategory = rule.lhs;
				// A rule's lhs indexes rulesPerCategory directly, so it must be a category index
				// below categories.Length; rules keep their relative order within each category.
				if (rulesPerCategory[lhsCategory] == null) rulesPerCategory[lhsCategory]=new Array<Rule>();
				rulesPerCategory[lhsCategory].push (rule);
				i++;
			}
			
			ruleByCategory = new Rule[categories.Length][];
			i = 0;
			while (i < categories.Length) {
				ruleByCategory [i] = new Rule[rulesPerCategory [i].Length];
				rulesPerCategory [i].copyInto (ruleByCategory[i]);
				i++;
			}
		}			
	}
}
