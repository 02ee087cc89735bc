/*
 * Extends the transform loader so a symbol may be written name:label, split at the first colon not
 * escaped by a backslash. The symbol keeps the part before the colon, and the label goes to
 * rule.lhsname or rule.rhsnames. findRules sets the per-rule fields name and childNames before the
 * base walk, findRhs appends one label per right-hand symbol during it, and findRules stores and
 * clears them afterwards. Labels found in translation, loaded from XML text elements by id,
 * replace a rule's braced transformation.
 */
using System;
using com.belrabex.std;
using com.belrabex.tokens;
using com.belrabex.util.xml;

namespace com.belrabex.chartparsing
{
	public class GrammarBNFTransformIdentsBuilder:GrammarBNFTransformBuilder
	{
		public GrammarBNFTransformIdentsBuilder()
		{
			translation = new Hash<string>();
		}
		
		private Hash<string> translation;	
		Array<object> childNames;
		string name;
		
		public void addTranslation(Xml n) {
			if ((n.nodeType == Xml.Document) || (n.nodeType==Xml.Element && !n.nodeName.Equals("text"))) {
				Iterator<Xml> i = n.iterator();
				while (i.hasNext()) addTranslation(i.next());
			} else if (n.nodeType == Xml.Element && n.nodeName.Equals("text")) {
				string id = n.get("id");
				string text = WXmlUtils.getElementContent(n);
				text = reformatText(text);
				translation.set(id, text);
			}
		}	
		
		
		public override void findNonTerminals(ChartNode node, Array<Object> tokens, Array<string> nonTerminals) {
			base.findNonTerminals(node, tokens, nonTerminals);
			if (node.isEqual("rule")) {
				// The base call has just pushed the raw left-hand token, so it is swapped for its
				// unlabelled part.
				string[] split = splitName(nonTerminals.pop());
				nonTerminals.push(split[0]);
			}
		}
		
		private string[] splitName(string str) {
			string[] s;
			int p = -1;
			// Example: a\:b finds the colon at 2, skips it as escaped, finds none after, and
			// yields just a:b; expr:e yields expr and e; a colon at index 0 never splits.
			do
				p = str.IndexOf(":", p+1);
			while (p > 0 && str[p-1] =='\\');
			if (p > 0) {
				s = new string[] { str.Substring(0, p), str.Substring(p+1)};
			}else {
				s = new string[] { str };
			}
			for (int i=0; i<s.Length; i++) s[i]=StringTools.replace(s[i], "\\:", ":");
			return s;
		}
		
		public override void findRules(ChartNode node, Array<Object> tokens, Array<object> rules, Hash<object> attrs) {
			if (node.isEqual("rule")) {
				childNames = new Array<Object>();
				ChartNode n = node.children[0];
				string lhs = (string)tokens[n.start];
				string[] split = splitName(lhs);
				// The token is overwritten in place so the base walk reads the stripped name.
				tokens[n.start]=split[0];
				if (split.Length==2) {
					name = split[1];
				}
			}
			base.findRules(node, tokens, rules, attrs);
			if (node.isEqual("rule")) {
				Rule rule = (Rule)rules.peek();
				rule.lhsname = name;
				rule.rhsnames = new string[childNames.Length];
				Std.copyInto(childNames, rule.rhsnames);
				name = null;
				childNames = null;
			}

		}
		
		public override void findTransformation(ChartNode node, Array<Object> tokens, Array<object> trans) {
			// The base calls this only for rules with a braced transformation, so a translation,
			// tokenized with GrammarTokens, takes the place of that list.
			if (name != null && translation.exists(name)) {
				string str = translation.get(name);
				Tokens p = new GrammarTokens(str);
				trans.addAll(p.getVector());
			} else {
				base.findTransformation(node, tokens, trans);
			}
		}
		
		public override void findRhs(ChartNode node, Array<Object> tokens, Array<object> rhs, Hash<int> i2p) {
			string name = null;
			if (node.isEqual("variable2")) {
				ChartNode n = node.children[0];
				string var = (string)tokens[n.start];
				string[] split = splitName(var);
				tokens[n.start]=split[0];
				if (split.Length==2) {
					name = split[1];
				}
			}				
			base.findRhs(node, tokens, rhs, i2p);
			if (node.isEqual("variable2")) {
					// Pushed for every variable2, null when unlabelled, so rhsnames stays aligned
					// with the right-hand positions.
					childNames.push(name);
			}			
		}
		
		private string reformatText(string text) {
			EReg r = new EReg(@"\$\{(\w+)\}");
			text = r.replace(text, @"$$$1");
			text = text.Replace(" (", " \\(");
			text = text.Replace(" )", " \\)");
			text = text.Replace(" ,", " \\,");
			return text;
		}		
	}
}
