/*
 * Builds a grammar from an extended BNF in which attributes can be declared for one rule or for a
 * braced block of rules, and a rule can end with a braced transformation list. It takes the same
 * path as the plain BNF loader: parse, then one walk for categories and one for rules. findRules
 * also passes a shared attribute table down the tree, saving and restoring it around each
 * rule_attr. It stores on each rule the transformation, every attribute in scope and any position
 * names as properties. The walkers are virtual so a subclass can rewrite tokens before this code
 * reads them.
 */
using System;
using com.belrabex.std;
using com.belrabex.tokens;

namespace com.belrabex.chartparsing
{
	public class GrammarBNFTransformBuilder:GrammarBuilder
	{
		public GrammarBNFTransformBuilder()
		{
		}
				
		Grammar grammarGrammar;
		
		
		/// <summary>
		/// Besides the listed categories, the names attributes, variable and integer, and the
		/// punctuation strings used below, become terminals of this meta grammar.
		/// </summary>
		public void initGrammar() {
			GrammarBuilder builder = new GrammarBuilder();
			builder.categories = new Category[] {
					new Category("grammar"),
					new Category("rule_attr"),
					new Category("attributes_decl"),
					new Category("attribute_list"),
					new Category("attribute"),
					new Category("rule"),
					new Category("rule_list"),
					new Category("variable_list"),
					new Category("variable2"),
					new Category("curled_variable_list"),
					new Category("result_list"),
					new Category("result"),
			};
			builder.packCategories();
			
			builder.rules = new Rule[] {
				builder.newRule("grammar", "rule_list"),
				builder.newRule("rule_list", "rule_attr"),
				builder.newRule("rule_list", "rule_list", "rule_attr"),
				builder.newRule("rule_attr", "rule"),
				builder.newRule("rule_attr", "attributes_decl", "rule"), 
				builder.newRule("rule_attr", "attributes_decl", "{", "rule_list", "}"), 
				builder.newRule("attributes_decl", "attributes", "attribute_list"), 
				builder.newRule("attribute_list", "attribute"), 
				builder.newRule("attribute_list", "attribute_list", "attribute"),
				builder.newRule("attribute", "variable"), 
				builder.newRule("attribute", "variable", "=", "variable"), 
				builder.newRule("attribute", "variable", "=", "integer"), 
				builder.newRule("rule", "variable", "::=", "variable_list"), 
				builder.newRule("rule", "variable", "::=", "variable_list", "curled_variable_list"), 
				builder.newRule("variable_list", "variable2"),
				builder.newRule("variable_list", "variable_list", "variable2"),
				builder.newRule("variable2", "variable"), 
				builder.newRule("variable2", "integer"), 
				builder.newRule("curled_variable_list", "{", "result_list", "}"), 
				builder.newRule("curled_variable_list", "{", "}"), 
				builder.newRule("result_list", "result"), 
				builder.newRule("result_list", "result_list", "result"), 
				builder.newRule("result", "variable"), 
				builder.newRule("result", "integer") 											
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
			
			if (!r.parserFinished()) {
				throw r.getException();
			}
			
			ChartNode n = r.getTree();

			VectorSet<string> nonterminals = new VectorSet<string>();
			
			findNonTerminals(n, td.getTokens().getVector(), nonterminals);
			
			categories = new Category[nonterminals.Length];
			for (int i=0; i<categories.Length; i++) categories[i] = new Category(nonterminals[i]);
			packCategories();

			Array<Object> resultRules = new Array<Object>();
			Hash<object> attrs = new Hash<object>();
			findRules(n, td.getTokens().getVector(), resultRules, attrs);
			
			rules = new Rule[resultRules.Length];
			for (int i=0; i<rules.Length; i++) rules[i] = (Rule) resultRules[i];
			packRules();
		}

		public virtual void findNonTerminals(ChartNode node, Array<Object> tokens, Array<string> nonTerminals) {
			if (node.isEqual("grammar")) findNonTerminals(node.children[0], tokens, nonTerminals);
			if (node.isEqual("rule_list")) for (int i=0; i<node.children.Length; i++) findNonTerminals(node.children[i], tokens, nonTerminals);
			if (node.isEqual("rule_attr")) {
				// A rule_attr has one child (rule), two (attributes_decl rule) or four
				// (attributes_decl { rule_list }); with four, the nested rule_list is children[2],
				// otherwise the rule is the last child.
				if (node.children.Length == 4) findNonTerminals(node.children[2], tokens, nonTerminals);
				else findNonTerminals(node.children[node.children.Length-1], tokens, nonTerminals);
			}
			if (node.isEqual("rule")) {
				ChartNode n1 = node.children[0];
				string nterm = (string)tokens[n1.start];
				nonTerminals.push(nterm);
			}
		}
		
		public virtual void findRules(ChartNode node, Array<Object> tokens, Array<object> rules, Hash<object> attrs) {
			if (node.isEqual("grammar")) findRules(node.children[0], tokens, rules, attrs);
			if (node.isEqual("rule_list")) for (int i=0; i<node.children.Length; i++) findRules(node.children[i], tokens, rules, attrs);
			
			// This part is used to process attributes that appear in rule blocks
			if (node.isEqual("rule_attr")) {
				// The table is copied first and restored afterwards, so attributes declared here
				// reach only the rules beneath this node. Example: with a=1 in scope, a block
				// declaring b gives its rules a and b, and later rules see only a. For a lone
				// rule, children[0] is the rule itself, and findAttributes ignores it.
				Hash<object> antAttrs = attrs.clone();
				findAttributes(node.children[0], tokens, attrs);
				if (node.children.Length == 4) findRules(node.children[2], tokens, rules, attrs);
				else findRules(node.children[node.children.Length-1], tokens, rules, attrs);
				
				attrs.clear();
				attrs.putAll(antAttrs);
			}
			if (node.isEqual("rule")) {
				ChartNode n = node.children[0];
				string lhs = (string)tokens[n.start];
								
				Array<object> aRhs = new Array<object>();
				
				Hash<int> i2p = new Hash<int>();
				findRhs(node.children[2], tokens, aRhs, i2p);
				
				string[] rhs = new String[aRhs.Length];
				aRhs.copyInto(rhs);
				Rule r = newRule(lhs, rhs);
				
				// Four children means a curled_variable_list follows the right-hand side.
				if (node.children.Length == 4) {
					Array<Object> aTrans = new Array<Object>();
					findTransformation(node.children[3], tokens, aTrans);
					object[] trans = new object[aTrans.Length];
					aTrans.copyInto(trans);
					r.setProperty("transformation", trans);
				}
				
				// Attributes are applied after the transformation, so an attribute named
				// transformation replaces it.
				Iterator<string> keys = attrs.keys();
				while (keys.hasNext()) {
					string key = keys.next();
					r.setProperty(key,attrs.get(key));
				}
				
				if (!i2p.isEmpty()) r.setProperty("positions", i2p);
				
				rules.push(r);
			}
		}
		
		/// <summary>
		/// The children[0] of attributes_decl is the attributes keyword, so the list is
		/// children[1]. A bare attribute is stored as the string "true"; name = value stores the
		/// value token itself, which may be a name or an integer token.
		/// </summary>
		private void findAttributes(ChartNode node, Array<Object> tokens, Hash<object> attrs) {
			if (node.isEqual("attributes_decl")) {
				findAttributes(node.children[1], tokens, attrs);
			}
			if (node.isEqual("attribute_list")) for (int i=0; i<node.children.Length; i++) findAttributes(node.children[i], tokens, attrs);
			if (node.isEqual("attribute")) {
				string key = (string)tokens[node.children[0].start];
				if (node.children.Length == 1) {
						attrs.set(key, "true");
				}
				if (node.children.Length == 3) {
						object value = tokens[node.children[2].start];
						attrs.set(key, value);
				}
				
			}
		}
		
		/// <summary>
		/// variable and integer leaves push their token object unchanged. A three-child variable2
		/// records its leading token as a position name mapped to rhs.Length, the index its symbol
		/// will take, with a null name stored under the empty key, and then descends into
		/// children[2].
		/// </summary>
		public virtual void findRhs(ChartNode node, Array<Object> tokens, Array<Object>  rhs, Hash<int> i2p) {
			if (node.isEqual("variable_list")) for (int i=0; i<node.children.Length; i++) findRhs(node.children[i], tokens, rhs, i2p);
			if (node.isEqual("variable2")) {
				if (node.children.Length == 1) findRhs(node.children[0], tokens, rhs, i2p);
				else if (node.children.Length == 3) {
					string position = (string)tokens[node.children[0].start];
					i2p.set(position ?? "",rhs.Length);
					findRhs(node.children[2], tokens, rhs, i2p);
				}
			}
			if (node.isEqual("variable") || node.isEqual("integer")) {
				object v = tokens[node.start];
				rhs.push(v);
			}
		}
		
		public virtual void findTransformation(ChartNode node, Array<Object> tokens, Array<object> trans) {
			// For the empty form { }, children[1] is the closing brace, which matches neither
			// branch, so trans stays empty.
			if (node.isEqual("curled_variable_list")) node = node.children[1];
			if (node.isEqual("result_list")) for (int i=0; i<node.children.Length; i++) findTransformation(node.children[i], tokens, trans);
			if (node.isEqual("result")) {
				string v = (string)tokens[node.start];
				trans.push(v);
			}
		}		
	}
}
