/*
 * Test node that holds child tests added through addObject and runs them in insertion order.
 * addObject casts each object to Test, so a non-null object that is not a Test throws
 * InvalidCastException when it is added.
 */
using System;
using com.belrabex.std;
namespace com.belrabex.util.test {
	public class TestFile : Test {
		private string id;
		private Array<Test> v = new Array<Test>();
		public TestFile() {
		}

		public void addObject(object obj) {
			v.push((Test)obj);
		}

		public virtual void test(Assertions ass) {
			for (int i = 0; i < v.Length; i++) {
				Test t = v[i];
				t.test(ass);
			}
		}

		public string getId() {
			return id;
		}

		public void setId(string id) {
			this.id = id;
		}
	}

}
