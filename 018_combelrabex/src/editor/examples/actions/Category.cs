/*
 * Test node for one category: when run it writes a header row with its name into every example
 * file, then runs each of its formulas in order.
 */
using System;
using com.belrabex.std;
using com.belrabex.util.test;
namespace com.belrabex.editor.examples.actions {
	public class Category : Test {
		private string name;
		private string id;
		private Context ct;
		private Array<Formula> fs = new Array<Formula>();
		public Category() {
		}

		public void addFormula(Formula f) {
			fs.push(f);
		}

		public void setName(string str) {
			name = str;
		}

		public string getId() {
			return id;
		}
		public void setId(string id) {
			this.id = id;
		}
		/// <summary>
		/// ct comes from setContext and has to be set before this runs; the headers are written
		/// before any formula row.
		/// </summary>
		public void test(Assertions ass) {
			int n = fs.Length;
			ct.tableHeaders(name);
			for (int i = 0; i < n; i++) {
				Formula f = fs[i];
				f.test(ass);
			}
		}

		public void setContext(Context c) {
			ct = c;
		}
	}

}
