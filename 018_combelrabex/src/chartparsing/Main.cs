/*
 * Builds small sample expression grammars with GrammarBuilder and runs one top-down parse as a
 * demonstration. main loads the third grammar, prints it, and parses the tokens of "sin ( x ) ^ 2"
 * toward the goal "expression". It then shows statistics and prints the tree of the edge that
 * spans the whole input with that category. Each init method replaces the builder in m, so only
 * the last one called is used.
 */
using System;
using StringBuffer = com.belrabex.std.StringBuf;
using com.belrabex.tokens;

namespace com.belrabex.chartparsing
{
	public class Main
	{
		/// <summary>
		/// Holds the grammar under construction; main reads it directly through the instance.
		/// </summary>
		private GrammarBuilder m;
		
		public void  initGrammar()
		{
			m = new GrammarBuilder();
			// Layered precedence from expression through plus, times and app down to atom, with +
			// and * right-recursive ("times + plus"). Application is atoms written side by side,
			// and an atom is a bracketed expression, an integer or a variable.
			m.categories = new Category[]{new Category("expression"), new Category("plus"), new Category("times"), new Category("atom"), new Category("app")};
			m.packCategories();
			m.rules = new Rule[]{m.newRule("expression", "plus"), m.newRule("plus", "times", "+", "plus"), m.newRule("plus", "times"), m.newRule("times", "app", "*", "times"), m.newRule("times", "app"), m.newRule("app", "atom", "app"), m.newRule("app", "atom"), m.newRule("atom", "(", "expression", ")"), m.newRule("atom", "integer"), m.newRule("atom", "variable"), m.newRule("atom", "integer", "atom", "+", "atom", 2)};
			m.packRules();
		}
		
		public void  initGrammar2()
		{
			m = new GrammarBuilder();
			m.categories = new Category[]{new Category("expr")};
			m.packCategories();
			// A single category with every binary operator recursive on both sides, so an input
			// such as "a + b * c" has more than one derivation.
			m.rules = new Rule[]{m.newRule("expr", "expr", "+", "expr"), m.newRule("expr", "expr", "-", "expr"), m.newRule("expr", "expr", "*", "expr"), m.newRule("expr", "expr", "/", "expr"), m.newRule("expr", "(", "expr", ")"), m.newRule("expr", "-", "expr"), m.newRule("expr", "expr", "expr"), m.newRule("expr", "integer"), m.newRule("expr", "variable")};
			m.packRules();
		}
		
		public void  initGrammar3()
		{
			m = new GrammarBuilder();
			// Mirrors the expression layers (plus, times, power, app, atom) with a c- copy whose
			// atoms are only bracketed c-expressions and integers. A measure is a c-expression
			// followed by a unit, and a unit is a sequence of the magnitudes m, km and s. The
			// functions sin and cos apply to an atom.
			m.categories = new Category[]{new Category("expression"), new Category("plus"), new Category("times"), new Category("atom"), new Category("app"), new Category("power"), new Category("function"), new Category("magnitude"), new Category("unit"), new Category("measure"), new Category("c-expression"), new Category("c-plus"), new Category("c-times"), new Category("c-atom"), new Category("c-power"), new Category("c-app")};
			m.packCategories();
			m.rules = new Rule[]{m.newRule("expression", "plus"), m.newRule("expression", "c-expression", 2), m.newRule("plus", "times", "-", "plus", 2), m.newRule("plus", "times", "+", "plus"), m.newRule("plus", "times"), m.newRule("times", "power", "/", "times"), m.newRule("times", "power", "*", "times"), m.newRule("times", "power", "times"), m.newRule("times", "power"), m.newRule("power", "app", "^", "power"), m.newRule("power", "-", "power"), m.newRule("power", "app"), m.newRule("app", "function", "atom", 2), m.newRule("app", "atom"), m.newRule("atom", "(", "expression", ")"), m.newRule("atom", "integer"), m.newRule("atom", "variable"), m.newRule("atom", "function"), m.newRule("atom", "unit"), m.newRule("atom", "measure"), m.newRule("function", "sin"), m.newRule("function", "cos"), m.newRule("magnitude", "m"), m.newRule("magnitude", "km"), m.newRule("magnitude", "s"), m.newRule("unit", "unit", "magnitude", 3), m.newRule("unit", "magnitude"), m.newRule("measure", "c-expression", "unit", 3), m.newRule("measure", "measure", "measure", 3), m.newRule("c-expression", "c-plus"), m.newRule("c-plus", "c-times", "-", "c-plus", 2), m.newRule("c-plus", "c-times", "+", "c-plus"), m.newRule("c-plus", "c-times"), m.newRule("c-times", "c-power", "/", "c-times"), m.newRule("c-times", "c-power", "*", "c-times"), m.newRule("c-times", "c-power", "c-times"), m.newRule("c-times", "c-power"), m.newRule("c-power", "c-app", "^", "c-power"), m.newRule("c-power", "-", "c-power"), m.newRule("c-power", "c-app"), m.newRule("c-app", "function", "c-atom"), m.newRule("c-app", "c-atom"), m.newRule("c-atom", "(", "c-expression", ")"), m.newRule("c-atom", "integer")};
			m.packRules();
		}
		
		public static void  main(String[] args)
		{
			// Any exception ends the demo without printing anything further.
			try
			{
				Main m = new Main();
				m.initGrammar3();
				m.m.show();
				// The goal name passed here must be one of the categories declared in
				// initGrammar3.
				TopDownParser parser = TopDownParser.newTopDownParser(m.m, "expression");
				parser.parse(new PlainTokens("sin ( x ) ^ 2"));
				parser.showStatistics();
				ChartTree tree = new ChartTree(parser.getGrammar(), parser.getGoal(), parser.getChart());
				ChartNode root;
				// Vertices run from 0 to getNVertices() - 1, and lexical lookup adds token i
				// between vertices i and i+1, so for n tokens this asks for an expression edge
				// from 0 to n.
				Edge resultEdge = (parser.getChart()).findEdgeWithCategory(0, parser.getChart().getNVertices() - 1, parser.getGrammar().getCategoryByName("expression"));
				root = tree.getTree(resultEdge);
				System.Console.WriteLine(ChartTree.toString2(root, parser.getTokens()));
			}
			catch (Exception)
			{
			}
		}

		public Main()
		{
		}
	}
}
