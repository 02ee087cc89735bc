/*
 * Runs a suite of tests described by XML files and writes an HTML and an XML report of the
 * results. loadTestList sets the report name and turns each .xml file in a folder into a Test
 * through Unserializer. It uses a tag-to-class map that starts with "test" mapped to TestFile, so
 * addClass and setContext must be called before loading to have any effect. execute then runs each
 * test with its own Assertions and records counts and status. It also sets failed, which
 * raiseExceptionOnError turns into an exception afterwards.
 */
using System;

namespace com.belrabex.util.test {
	public class TestList {
		private com.belrabex.std.Hash<System.Type> classes = new com.belrabex.std.Hash<System.Type>();
		/// <summary>
		/// Loaded Test objects in the order the folder listing gave them; resetTests drops them so
		/// a new list can be loaded.
		/// </summary>
		private com.belrabex.std.Array<System.Object> tests;
		private System.String output = "results";
		private System.String name;
		private bool failed;
		private System.Object context;
		private System.String debugTest;
		private System.String qualifiedName;
		public TestList() {
			addClass("test", typeof(com.belrabex.util.test.TestFile));
			resetTests();
		}
		public virtual void resetTests() {
			tests = new com.belrabex.std.Array<System.Object>();
		}
		public virtual void loadTestList(System.String name, System.String folder) {
			com.belrabex.system.Storage path = com.belrabex.system.Storage.newStorage(folder);
			System.String[] files = path.list();
			setName(name);
			for(int i = 0; i < files.Length; i++) {
				System.String file = files[i];
				if(file.EndsWith(".xml")) {
					loadTest(path, files[i]);
				}
			}
		}
		public virtual void addClass(System.String tag, System.Type cls) {
			classes.set(tag, cls);
		}
		/// <summary>
		/// Takes effect only when the debug property is exactly "true". execute then runs just the
		/// test whose id equals name and skips the rest.
		/// </summary>
		public virtual void setDebugTest(System.String name) {
			System.String debuggingProperty = com.belrabex.std.Std.getProperty("com.belrabex.util.test.debug");
			if(debuggingProperty != null && debuggingProperty.Equals("true")) debugTest = name;
		}
		/// <summary>
		/// Each test's evidence files go under output/&lt;test id&gt;/ and the page sits directly
		/// in output, so the relative links inside messages resolve from the page.
		/// </summary>
		public virtual void execute() {
			com.belrabex.system.Storage dir = com.belrabex.system.Storage.newStorage(output);
			dir.mkdirs();
			System.String page = output + "/" + qualifiedName + ".html";
			com.belrabex.system.Storage fileXml = com.belrabex.system.Storage.newStorage(output + "/" + qualifiedName + ".xml");
			com.belrabex.system.Storage file = com.belrabex.system.Storage.newStorage(page);
			// Both reports are started with write and then extended with append for each test and
			// for the closing tags.
			fileXml.write("<test-results>");
			file.write("<html><head><META http-equiv=\"Content-Type\" content=\"text/html; charset=UTF-8\"></head><body>");
			failed = false;
			for(int j = 0; j < tests.Length; j++) {
				com.belrabex.util.test.Test test = (com.belrabex.util.test.Test) tests[j];
				System.String name = test.getId();
				if(debugTest != null && !debugTest.Equals(name)) continue;
				// A fresh Assertions for each test keeps counts and messages separate between
				// tests.
				com.belrabex.util.test.Assertions assertions = new com.belrabex.util.test.Assertions();
				assertions.setOutputDir(name);
				assertions.setBaseDir(output);
				bool res;
				com.belrabex.std.Date startTest = com.belrabex.std.Date.now();
				// An exception ends the test early. Its stack trace goes to the page and the
				// console, and the test is marked failed even if no assertion failed.
				try {
					test.test(assertions);
					res = true;
				} catch (System.Exception ex) {
					file.append("<pre>" + (com.belrabex.std.Std.getStackTrace(ex)) + "</pre>");
					System.Console.WriteLine(com.belrabex.std.Std.getStackTrace(ex));
					res = false;
				}
				com.belrabex.std.Date t = com.belrabex.std.Date.now();
				System.Console.WriteLine("Time: " + (t.getTime() - startTest.getTime()) + " ms");
				fileXml.append("<test-result id=\"" + (name) + "\">");
				System.String str;
				if(!res || assertions.errors > 0) {
					str = "failed";
					failed = true;
				} else {
					str = "ok";
				}
				fileXml.append("<ntests>" + assertions.n + "</ntests>");
				fileXml.append("<nerrors>" + assertions.errors + "</nerrors>");
				fileXml.append("<status>" + (str) + "</status>");
				file.append("<b>" + (name) + "</b> ");
				if(str.Equals("ok")) {
					file.append("<font color='green'>OK</font>");
				} else {
					file.append("<font color='red'>failed</font>");
				}
				file.append(" " + assertions.errors + "/" + assertions.n + " ");
				file.append("<br>");
				for(int i = 0; i < assertions.v.Length; i++) {
					System.String s = assertions.v[i];
					file.append("&nbsp;&nbsp;");
					// An empty message is shown as "Undefined error" so the line is not blank.
					if(s.Length > 0) file.append(s); else file.append("Undefined error");
					file.append("<br/>");
				}
				fileXml.append("</test-result>");
			}
			fileXml.append("</test-results>");
			file.append("</body></html>");
			System.Console.WriteLine("Output file: " + (System.Object) page);
		}
		/// <summary>
		/// The test id is the file name including its extension, e.g. "sum.xml", which execute also
		/// uses as the test's evidence folder name.
		/// </summary>
		private void loadTest(com.belrabex.system.Storage parent, System.String name) {
			com.belrabex.system.Storage file = com.belrabex.system.Storage.newStorageWithParent(parent, name);
			System.String xml = file.read();
			com.belrabex.std.Xml x = com.belrabex.util.xml.WXmlUtils.parseXML(xml);
			com.belrabex.util.test.Unserializer u = new com.belrabex.util.test.Unserializer(classes);
			u.setContext(context);
			com.belrabex.util.test.Test test = (com.belrabex.util.test.Test) u.unserialize(x);
			test.setId(name);
			tests.push(test);
		}
		/// <summary>
		/// Reflects only the last execute call; before any run failed is false, so nothing is
		/// thrown.
		/// </summary>
		public virtual void raiseExceptionOnError() {
			if(failed) {
				throw new com.belrabex.std.Error("Failed test.");
			}
		}
		public virtual void setContext(System.Object obj) {
			context = obj;
		}
		/// <summary>
		/// Example: name "suite" with the qualifyName property "net" gives qualifiedName
		/// "suite.net", so the reports become suite.net.html and suite.net.xml. An empty or unset
		/// property leaves "suite".
		/// </summary>
		public virtual void setName(System.String name) {
			this.name = name;
			qualifiedName = name;
			System.String qualifier = com.belrabex.std.Std.getProperty("com.belrabex.util.test.qualifyName");
			if(qualifier != null && qualifier.Length > 0) qualifiedName = qualifiedName + "." + qualifier;
		}
	}
}
