/*
 * Builds a grammar that runs each rule's transformation backwards. Categories are copied by name
 * in the same order, so ids carry over. A rule without a transformation is copied symbol for
 * symbol. A rule with a transformation takes the transformation's items as its right-hand side and
 * gets a new transformation that rebuilds the original right-hand side. Other properties are
 * copied, with priority handling adjusted for the inverse.
 */
using System;
using com.belrabex.std;
using com.belrabex.tokens;

namespace com.belrabex.chartparsing
{
	public class GrammarInverseBuilder
	{
		public GrammarInverseBuilder()
		{
		}
				
		Grammar grammar;
		
		public Grammar invert(Grammar g) {
			grammar = g;
			
			// First create categories
			GrammarBuilder b = new GrammarBuilder();
			Array<object> cats = new Array<object>();
			for (int i=0; i<g.categories.Length; i++) {
				Category c = new Category(g.categories[i].name);
				cats.push(c);			
			}
			b.setCategories(cats);
			b.packCategories();
			
			// Do inverse rules. There are two cases: (1) rules with transformation and (2) rules
			// without transformation
			Array<object> rules = new Array<object>();			
			for (int i=0; i<g.rules.Length; i++) {
				Rule r = g.rules[i];
				try {
				object[] trans = (object[]) r.getProperty("transformation");
				Rule r2;
				object[] rhs;
				if (trans == null) {
					// Case where no transformation
					rhs = new Object[r.rhs.Length];
					for (int j=0; j<rhs.Length; j++) {
						int cat = r.rhs[j];
						if (g.isTerminalCategory(cat)) {
							// Terminals are passed as their values and categories as Category
							// objects, so the object form of newRule resolves them by name in the
							// new grammar.
							rhs[j] = g.getTerminal(cat).value;
						} else {
							rhs[j] = g.categories[cat];
						}
					}
					r2 = b.newRule(g.categories[r.lhs].name, rhs, r.precedence);
					if (r.rhsnames != null) {
						r2.rhsnames = new string[r.rhsnames.Length];
						for (int j=0; j<r2.rhsnames.Length; j++) r2.rhsnames[j] = r.rhsnames[j];
					}
				} else {
					// Case where there is a transformation

					string[] rnames = new string[trans.Length];
					bool hasNames = false;

					// Replace positional parameters for names
					if (trans.Length == 0) {
						rhs = new object[1];
						// An empty transformation becomes the single terminal empty.
						rhs[0]="empty";
					} else {
						rhs = new object[trans.Length];
						for (int k=0; k<rhs.Length; k++) {
							object t = trans[k];
							if (t is TreeToken) {
								TreeToken tk = (TreeToken)t;
								int kk = -1;
								// Parameter numbers are 1-based, so number 2 selects rhs[1]; a
								// named parameter takes the last matching rhsnames slot. Example:
								// trans [2, x, 1] over A B gives the new rhs B x A.
								if (tk.isParamNumber()) {
									kk = tk.getParamNumber() - 1;
								} else if (tk.isParamName()) {
									for (int z=0; z<r.rhsnames.Length; z++) {
										if (tk.name.Equals (r.rhsnames[z])) {
											kk = z;
										}
									}
									rnames[k] = tk.name;
									hasNames = true;
								}
								if (kk >= 0) {
									int cat = r.rhs[kk];
									if (!g.isTerminalCategory(cat)) {
										rhs[k] = g.categories[cat];
									} else {
										rhs[k] = g.getTerminal(cat).value;
									}
								}
							}
							// Literals, and parameters with no matching position, are kept as
							// terminals.
							if (rhs[k]==null) {
								rhs[k] = t;
							}
						}
					}
					// Create rule
					r2 = b.newRule(g.categories[r.lhs].name, rhs, r.precedence);
					if (hasNames) {
						r2.rhsnames = rnames;
					}
					
					rhs = new Object[r.rhs.Length];
					int V = 0;
					for (int j=0; j<r.rhs.Length; j++) {
						int cat = r.rhs[j];
						// For each original position j, the reverse transformation points at where
						// j's parameter sits in the new rhs. Continuing the example: A's parameter
						// is at index 2, so A gets TreeToken(3), and B gets TreeToken(1). An
						// unreferenced category cannot be rebuilt and throws.
						int kk = findNumericParameter(trans, j);
						if (kk >= 0) {
							rhs[V] = new TreeToken(kk+1);
						} else if (r.rhsnames != null && r.rhsnames[j] != null) {
							rhs[V] = new TreeToken(r.rhsnames[j],true);
						} else {
							if (g.isTerminalCategory(cat)) {
								rhs[V] = g.getTerminal(cat).value;
								// Signal needed to remove empty category
								if (rhs[V].Equals("empty" )) {
									// An empty terminal is dropped: rhs is shortened by one while
									// keeping the earlier entries, and V steps back so the next
									// symbol takes this slot.
									object[] rhs2 = new object[rhs.Length-1];
									int q=0;
									while (q<V) {
										rhs2[q] = rhs[q];
										q++;
									}
									rhs = rhs2;
									V--;
								}
							} else {
								throw new Error("Impossible to compute inverse due to category " + g.categories[cat].name);
							}
						}
						V++;
					}
					r2.setProperty("transformation", rhs);	
				}
				r2.lhsname = r.lhsname;
				Hash<object> props = r.getProperties();
				if (props != null) {
					Iterator<string> iter = props.keys();
					while (iter.hasNext()) {
						string p = iter.next();
						object x = props.get(p);
						if (!p.Equals("transformation") && !p.Equals("priority") && !p.Equals("inverse_priority")) {
							r2.setProperty(p, x);
						}
					}
					// When inverse_priority exists it becomes the new rule's priority, and the old
					// priority, if any, becomes its inverse_priority; otherwise the priority
					// carries over unchanged.
					string i_priority = (string) r.getProperty("inverse_priority");
					string priority = (string) r.getProperty("priority");
					if (i_priority!=null) {
						r2.setProperty("priority",i_priority);
						if (priority !=null) r2.setProperty("inverse_priority",priority);
					} else if (priority != null) {
						r2.setProperty("priority",priority);
					}
				}
				rules.push(r2);
				} catch (Exception e) {
					// Wraps any failure with the index of the rule being inverted.
					throw new Error("Error processing rule number " + i, e);
				}
			}
			b.setRules(rules);
			b.packRules();
			return b;
		}
		
		private int findNumericParameter(object[] ts, int j) {
			for (int i=0; i<ts.Length; i++) {
				object o = (ts[i]);
				if (o is TreeToken) {
					TreeToken t = (TreeToken) o;
					if (t.isParamNumber()) {
						int k = t.getParamNumber()-1;
						if (k == j) return i;
					}
				}
			}
			return -1;
		}
	}
}
