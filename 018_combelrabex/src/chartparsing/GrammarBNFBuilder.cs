/*
 * Turns BNF text into a grammar held in this builder. A small hand-built grammar describing BNF is
 * parsed against the input with TopDownParser, and the resulting tree is then walked twice. The
 * first walk collects each rule's left-hand name to form the categories. These must be packed
 * before the second walk, because newRule then resolves right-hand names that match a category to
 * its id and turns all other names into terminals.
 */
using System;
using com.belrabex.std;
using com.belrabex.tokens;

namespace com.belrabex.chartparsing
{
	public class GrammarBNFBuilder:GrammarBuilder
	{
		public GrammarBNFBuilder()
		{
		}
				
		Grammar grammarGrammar;
		
		/// <summary>
		/// "variable" and "::=" are not declared categories, so newRule makes them terminals of
		/// this meta grammar; rule_list and variable_list are left-recursive lists.
		/// </summary>
		private void initGrammar() {
			GrammarBuilder builder = new GrammarBuilder();
			builder.categories = new Category[] {
					new Category("grammar"),
					new Category("rule"),
					new Category("rule_list"),
					new Category("variable_list"),
			};
			builder.packCategories();
			
			builder.rules = new Rule[] {
				builder.newRule("grammar", "rule_list"),
				builder.newRule("rule_list", "rule"),
				builder.newRule("rule_list", "rule_list", "rule"),
				builder.newRule("rule", "variable", "::=", "variable_list"),
				builder.newRule("variable_list", "variable"),
				builder.newRule("variable_list", "variable_list", "variable"),				
			};
			builder.packRules();
			
			grammarGrammar = builder;
		}	
		
		public void load(string str) {
			load(new PlainTokens(str));
		}		
		
		public void load(Tokens p) {
			
			initGrammar();
			
			TopDownParser td = TopDownParser.newTopDownParser(grammarGrammar, "grammar");
			td.parse(p);
			
			ParserResult r = new ParserResult(td.getChart(), td.getGrammar(), "grammar", td.getTokens());
			
			// An incomplete parse throws the exception built by ParserResult before any categories
			// or rules are replaced.
			if (!r.parserFinished()) {
				throw r.getException();
			}
			
			ChartNode n = r.getTree();

			VectorSet<string> nonterminals = new VectorSet<string>();
			
			findNonTerminals(n, td.getTokens().getVector(), nonterminals);
			
			categories = new Category[nonterminals.Length];
			// A category's id is its position in nonterminals, which follows the order in which
			// the rules were found.
			for (int i=0; i<categories.Length; i++) categories[i] = new Category(nonterminals[i]);
			packCategories();

			Array<Object> resultRules = new Array<Object>();
			findRules(n, td.getTokens().getVector(), resultRules);
			
			rules = new Rule[resultRules.Length];
			for (int i=0; i<rules.Length; i++) rules[i] = (Rule) resultRules[i];
			packRules();
		}

		/// <summary>
		/// Descends only through grammar and rule_list nodes; the start of a rule's first child is
		/// a token index, and that token is the left-hand name.
		/// </summary>
		private void findNonTerminals(ChartNode node, Array<Object> tokens, Array<string> nonTerminals) {
			if (node.isEqual("grammar")) findNonTerminals(node.children[0], tokens, nonTerminals);
			if (node.isEqual("rule_list")) for (int i=0; i<node.children.Length; i++) findNonTerminals(node.children[i], tokens, nonTerminals);
			if (node.isEqual("rule")) {
				ChartNode n1 = node.children[0];
				string nterm = (string)tokens[n1.start];
				nonTerminals.push(nterm);
			}
		}	
		
		private void findRules(ChartNode node, Array<Object> tokens, Array<object> rules) {
			if (node.isEqual("grammar")) findRules(node.children[0], tokens, rules);
			if (node.isEqual("rule_list")) for (int i=0; i<node.children.Length; i++) findRules(node.children[i], tokens, rules);
			if (node.isEqual("rule")) {
				ChartNode n = node.children[0];
				string lhs = (string)tokens[n.start];
								
				Array<object> aRhs = new Array<object>();
				// children[2] is the variable_list that follows the variable and ::= children;
				// findRhs flattens it left to right.
				findRhs(node.children[2], tokens, aRhs);
				
				string[] rhs = new String[aRhs.Length];
				aRhs.copyInto(rhs);
				
				rules.push(newRule(lhs, rhs));
			}
		}
		
		private void findRhs(ChartNode node, Array<Object> tokens, Array<Object> rhs) {
			if (node.isEqual("variable_list")) for (int i=0; i<node.children.Length; i++) findRhs(node.children[i], tokens, rhs);
			if (node.isEqual("variable")) {
				string v = (string)tokens[node.start];
				rhs.push(v);
			}
		}
		
	}
}
