/*
 * Lets grammars be written by name: set categories, call packCategories, create rules with
 * newRule, then call packRules. newRule maps each right-hand name to a category id when one
 * matches. Otherwise it maps the name to a terminal id taken from vterminal in first-seen order.
 * packRules then numbers the rules, builds the terminal array from vterminal and groups the rules
 * through the base class.
 */
using System;
using com.belrabex.std;

namespace com.belrabex.chartparsing
{
	public class GrammarBuilder:Grammar
	{
		public GrammarBuilder()
		{
		}
				
		/// <summary>
		/// Terminal values in first-use order; a value's index plus FIRST_TERMINAL_ID is its id,
		/// kept for every later rule that uses it.
		/// </summary>
		private Array<object> vterminal = new Array<object>();

		/// <summary>
		/// Each shorter overload wraps its names into an array; the ones without prec use
		/// precedence 0.
		/// </summary>
		public Rule newRule(string lhs, string rhs0) {
			return newRule(lhs, new string [1] { rhs0 } );
		}
		
		public Rule newRule(string lhs, string rhs0, string rhs1) {
			return newRule(lhs, new string [2] { rhs0, rhs1 } );
		}
		
		public Rule newRule(string lhs, string rhs0, string rhs1, string rhs2) {
			return newRule(lhs, new string [3] { rhs0, rhs1, rhs2 } );
		}		
		
		public Rule newRule(string lhs, string rhs0, string rhs1, string rhs2, string rhs3) {
			return newRule(lhs, new string [4] { rhs0, rhs1, rhs2, rhs3} );
		}			
		
		public Rule newRule(string lhs, string rhs0, int prec) {
			return newRule(lhs, new string [1] { rhs0 }, prec );
		}
		
		public Rule newRule(string lhs, string rhs0, string rhs1, int prec) {
			return newRule(lhs, new string [2] { rhs0, rhs1 }, prec );
		}
		
		public Rule newRule(string lhs, string rhs0, string rhs1, string rhs2, int prec) {
			return newRule(lhs, new string [3] { rhs0, rhs1, rhs2 }, prec );
		}		
		
		public Rule newRule(string lhs, string rhs0, string rhs1, string rhs2, string rhs3, int prec) {
			return newRule(lhs, new string [4] { rhs0, rhs1, rhs2, rhs3}, prec );
		}			

		public Rule newRule(string lhs, string[] rhs) {
			return newRule(lhs, rhs, 0);
		}
		
		public Rule newRule(string lhs, string[] rhs, int prec) {
			int lhsID;
			int[] rhsID;
			
			lhsID = getCategoryByName(lhs);
			rhsID = new int[rhs.Length];
			// Example: categories [expr] and rhs expr + expr give 0, then FIRST_TERMINAL_ID+0 for
			// the new terminal +, then 0. Once packRules has built the terminal array,
			// getCategoryByName can return a terminal id itself.
			for (int i=0; i<rhs.Length; i++) {
				int returnedID = getCategoryByName(rhs[i]);
				if (returnedID < 0) {
					returnedID = vterminal.indexOf(rhs[i]);
					if (returnedID < 0) {
						returnedID = vterminal.Length;
						vterminal.push(rhs[i]);
					}
					returnedID += Grammar.FIRST_TERMINAL_ID;
				}
				rhsID[i] = returnedID;
			}
			return new Rule(lhsID, rhsID, prec);
		}
		
		public Rule newRule(string lhs, object[] rhs, int prec) {
			int lhsID;
			int[] rhsID;

			lhsID = getCategoryByName(lhs);
			rhsID = new int[rhs.Length];
			for (int i=0; i<rhs.Length; i++) {
				object o = rhs[i];
				int returnedID;
				// Only Category objects are looked up, by name, throwing if unknown; any other
				// object, a string included, is a terminal value matched with indexOf.
				if (o is Category) {
					Category catById = (Category) o;
					returnedID = getCategoryByName(catById.name);
					if (returnedID < 0) throw new Error("Unknown category " + catById.name);
				} else {
					returnedID = vterminal.indexOf(o);
					if (returnedID < 0) {
						returnedID = vterminal.Length;
						vterminal.push(o);
					}
					returnedID += Grammar.FIRST_TERMINAL_ID;
				}
				rhsID[i] = returnedID;
			}
			
			return new Rule(lhsID, rhsID, prec);
		}		
		
		public void setCategories(Array<object> v) {
			categories = new Category[v.Length];
			v.copyInto(categories);
		}

		public void setRules(Array<object> v) {
			rules = new Rule[v.Length];
			v.copyInto(rules);
		}
		
		public void packCategories() {
			for (int i=0; i<categories.Length; i++) {
				// Ids must equal positions because rules store category indexes and ToString
				// indexes categories by lhs.
				categories[i].id = i;
			}
		}

		public override void packRules() {
			for (int i=0; i<rules.Length; i++) {
				rules[i].id = i;
			}			
			
			// Rebuilt wholly from vterminal, so terminals added by newRule calls after an earlier
			// packRules appear here too.
			terminal = new Terminal[vterminal.Length];
			for (int i=0; i<terminal.Length; i++) {
				terminal[i] = new Terminal();
				terminal[i].id = i + Grammar.FIRST_TERMINAL_ID;
				terminal[i].value = vterminal[i];
			}
				
			base.packRules();
		}

		public void show() {
			Logger.finestln(ToString());
		}
		
		public override string ToString() {
			StringBuf buf = new StringBuf();
			buf.add("Categories\n");
			for (int i=0; i<categories.Length; i++) {
				buf.add(categories[i].id + ": "+categories[i].name +"\n");
			}
			buf.add("\n");
			buf.add("Rules\n");
			for (int i=0; i<rules.Length; i++) {
				buf.add(""+rules[i].id +": "+ categories[rules[i].lhs].name);
				buf.add(" -> ");
				Rule r = rules[i];
				for (int j=0; j<rules[i].rhs.Length; j++) {
					int rhs = r.rhs[j];
					if (rhs < Grammar.FIRST_TERMINAL_ID) {
						buf.add(categories[rhs].name);
					} else  {
						Terminal t = terminal[rhs - Grammar.FIRST_TERMINAL_ID];
						// String terminals print quoted and others in brackets; array-valued
						// properties print in braces, and the rule's index ends the line.
						if (t.value is String) buf.add("'"+t+"'"); else buf.add("["+t+"]");
					}
					buf.add(" ");
				}
				Hash<object> props = r.getProperties();
				if (props != null) {
					Iterator<string> iter = props.keys();
					while (iter.hasNext()) {
						string p = iter.next();
						object v = r.getProperty(p);
						buf.add(" "+p+"=");
						if (v is object[]) {
							object[] vs = (object[]) v;
							buf.add("{");
							for (int j=0; j<vs.Length; j++) {
								if (j>0) buf.add(", ");
								buf.add(""+vs[j]);
							}
							buf.add("}");
						}
						else buf.add(""+v);
						if (iter.hasNext()) buf.add(",");
					}
				}
				buf.add("["+i+"]");
				buf.add("\n");
			}
			return buf.ToString();
		}
	}
}
