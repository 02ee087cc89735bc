/*
 * Test node for one test file. It sets the context name from its own name, adding a qualifier from
 * the com.belrabex.util.test.qualifyName property when one is set, then begins every example file,
 * runs its child tests, ends the pages and saves them. The name set here prefixes every page file
 * name and generated id.
 */
using com.belrabex.std;
using com.belrabex.util.test;
using com.belrabex.system;
namespace com.belrabex.editor.examples.actions {
	public class TestExampleFile : TestFile {
		private Context ct;
		private string name;
		public TestExampleFile() {
		}

		public void setContext(Context ct) {
			this.ct = ct;
		}
		public override void test(Assertions ass) {
			string qualify = Std.getProperty("com.belrabex.util.test.qualifyName");
			// Example: name "basic" with qualifier "q" gives "basic.q".
			if (qualify != null) ct.setName(name + "." + qualify);
			else ct.setName(name);
			ct.begin();
			base.test(ass);
			ct.end();
			ct.save();
		}
		public string getName() {
			return name;
		}

		public void setName(string name) {
			this.name = name;
		}
	}

}
