/*
 * Test node for one formula: when run it adds the MathML namespace to the math tag and passes that
 * MathML, together with an HTML rendering of the original source, to every example file through
 * the context.
 */
using System;
using com.belrabex.editor.services;
using com.belrabex.util.test;
using com.belrabex.util.xml;
namespace com.belrabex.editor.examples.actions {
	public class Formula {
		private static bool CREATE_IMAGES = true;
		private string f;
		private string tags;
		private string attributes;
		private string id;
		private Context ct;
		private PublicServicesInterface services;

		public Formula() {
			services = PublicServices.getInstance();
		}

		public void setValue(string str) {
			f = str;
		}

		public void setTags(string str) {
			tags = str;
		}

		public void setAttributes(string str) {
			attributes = str;
		}

		public void setId(string str) {
			id = str;
		}

		public void test(Assertions ass) {
			PrettyMathml mathml = new PrettyMathml();
			// string.Replace changes every "<math" occurrence; PrettyMathml gets the unmodified f,
			// so the displayed source shows no added namespace.
			string fMathml = f.Replace("<math", "<math xmlns=\"http://www.w3.org/1998/Math/MathML\"");
			ct.renderMathml(fMathml, mathml.toHtml(f));
		}

		public void setContext(Context c) {
			ct = c;
		}

		private class FlashFile {
			public string name;
			public int width;
			public int height;
			public FlashFile() {
			}
		}
	}

}
