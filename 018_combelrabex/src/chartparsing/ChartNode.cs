/*
 * Node of a parse tree with the vertex span it covers. A terminal leaf holds a Terminal, and an
 * inner node holds a Category plus children. rule starts at -1 until a tree builder sets it.
 */
using System;


namespace com.belrabex.chartparsing {
	
	public class ChartNode{
		public ChartNode() : base() {
			rule = - 1;
		}
		
		public bool isTerminal;
		
		public Category category;
		
		public Terminal terminal;
		
		public ChartNode[] children;
		
		public int start;
		
		public int end;
		
		public int rule;
		
		/// <summary>
		/// An empty terminal is one that covers zero tokens.
		/// </summary>
		public bool isEmpty() {
			return isTerminal && start == end;
		}
		
		public bool isEqual(object str) {
			if (isTerminal) {
				return terminal.value.Equals(str);
			}
			else {
				return category.name.Equals(str);
			}
		}
		
		public override string ToString() {
			if (isTerminal)
				return terminal.value.ToString();
			return category.name;
		}
	}
}
