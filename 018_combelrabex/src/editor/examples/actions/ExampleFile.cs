/*
 * Base writer for one HTML example page. begin starts a fresh buffer with navigation links and
 * opens a table, subclasses add rows in renderMathml, end closes the table, and save wraps the
 * buffer in a fixed head and footer and writes it into the context's output folder. Every page
 * comes in two variants, with and without MathML source, which link to each other by file name.
 */
using System;
using com.belrabex.editor.services;
using com.belrabex.std;
using com.belrabex.system;
namespace com.belrabex.editor.examples.actions {
	public class ExampleFile {
		/// <summary>
		/// Read by the image writers: when false, file names and ids are still assigned and cached,
		/// but no image file is written.
		/// </summary>
		public static bool CREATE_IMAGES = true;
		public StringBuf sb;
		public string name;
		public bool withMathml;
		public Context ct;
		public ExampleFile(string name, bool mathml) {
			this.name = name;
			withMathml = mathml;
		}
		public void setContext(Context ct) {
			this.ct = ct;
		}
		public string getPre() {
			string doc = "<!DOCTYPE html PUBLIC \"-//W3C//DTD XHTML 1.0 Strict//EN\" \"http://www.w3.org/TR/xhtml1/DTD/xhtml1-strict.dtd\">";
			string head = "<head> <title>Title</title> <meta http-equiv=\"Content-Type\" content=\"text/html; charset=UTF-8\" />";
			head += "<link type=\"text/css\" rel=\"stylesheet\" media=\"all\" href=\"../../style.css\" />";
			head += "<!--[if IE]>\n<link rel=\"stylesheet\" type=\"text/css\" href=\"../../style-ie.css\" />\n<![endif]-->";
			head += this.getCustomHead();
			head += "</head>";
			return doc + "<html>" + head + "<body><div class=\"main-examples\">";
		}

		public virtual string getCustomHead() {
			return "";
		}

		public string getPost() {
			return "</div><script src=\"../../resources/google_analytics.js\" type=\"text/javaScript\"></script></body></html>";
		}

		public virtual void begin() {
			// A new buffer on each begin, so each test file's page starts empty.
			sb = new StringBuf();
			string showMathmlString;
			if (withMathml) {
				showMathmlString = "Hide MathML";
			} else {
				showMathmlString = "Show MathML";
			}
			sb.add("<p>");
			sb.add("<a href=\"../index.html\">Examples</a> | ");
			// Points to the other variant, so the with-source page links to "-no-src" and back.
			sb.add("<a href=\"" + getFileName(!withMathml) + "\">" + showMathmlString + "</a>");
			sb.add("</p>");
			sb.add("<table><tbody>");
		}

		public virtual void end() {
			sb.add("</tbody></table>");
		}

		public virtual void save() {
			saveToFile(getFileName());
		}

		public string getFileName() {
			return getFileName(withMathml);
		}
		/// <summary>
		/// Example: context name "t1" and writer name "-png" give "t1-png.html" when b is true and
		/// "t1-png-no-src.html" when it is false.
		/// </summary>
		public string getFileName(bool b) {
			if (b) {
				return ct.getName() + name + ".html";
			} else {
				return ct.getName() + name + "-no-src.html";
			}
		}
		public void saveToFile(string fileName) {
			string output = getOutputFolder() + "/" + fileName;
			Console.WriteLine("Saving file: " + output);
			Storage stor = Storage.newStorage(output);
			stor.write(toHtmlString(sb));
		}
		public string getOutputFolder() {
			return ct.getOutputFolder();
		}
		private string toHtmlString(StringBuf sb) {
			return getPre() + sb.ToString() + getPost();
		}

		public string newId() {
			return ct.newId();
		}

		public virtual void renderMathml(string m, string p) {
		}

		/// <summary>
		/// Spans two columns; transformation writers add three cells per row, so their header does
		/// not cover every column.
		/// </summary>
		public void tableHeaders(string name) {
			sb.add("<tr><th colspan='2'>");
			sb.add(name);
			sb.add("</th></tr>");
		}
	}

}
