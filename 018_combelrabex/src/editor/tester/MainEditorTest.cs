/*
 * Runs the editor test suite. It maps each name used by the test lists, such as "assert" or
 * "keys", to a class, then loads the "editor" list from tests/editor-tests and executes it on the
 * plain editor model. Only when the js property is set does it reset the tests and repeat with the
 * "editor.js" list on the JS-backed model. raiseExceptionOnError is called after each pass.
 */
using com.belrabex.editor.tester.actions;
using com.belrabex.std;
using com.belrabex.system;
using com.belrabex.util.test;

namespace com.belrabex.editor.tester
{
	public class MainEditorTest
	{
		public const string TESTS_PATH = "tests/editor-tests";
		public const bool DO_REFERENCE = true;

		public void  run()
		{
			System.Console.WriteLine("Current path: "+Storage.getCurrentPath());
			TestList tl = new TestList();
			tl.addClass("assert", typeof(EditorTest));
			tl.addClass("content", typeof(ContentAction));
			tl.addClass("image", typeof(ImageAction));
			tl.addClass("getXml", typeof(GetXmlAction));
			tl.addClass("setXml", typeof(SetXmlAction));
			tl.addClass("keys", typeof(KeysAction));
			tl.addClass("undoSteps", typeof(UndoStepsAction));
			tl.addClass("action", typeof(ActionAction));
			tl.addClass("setCaret", typeof(SetCaretAction));
			tl.addClass("getCaret", typeof(GetCaretAction));
			tl.addClass("key", typeof(KeyAction));
			tl.addClass("getFlag", typeof(GetFlagAction));
			tl.addClass("getSet", typeof(GetSetAction));
			
			// Set before execute because EditorTest.initEditor compares this flag to decide
			// whether to rebuild the editor.
			TestEditorModelBuilder.js = false;
			tl.setDebugTest("i18n.xml");
			
			tl.loadTestList("editor", TESTS_PATH);
			tl.execute();
			tl.raiseExceptionOnError();
			
			if (Std.getProperty("com.belrabex.editor.tester.js") != null)
			{
				tl.resetTests();
				TestEditorModelBuilder.js = true;
				tl.loadTestList("editor.js", TESTS_PATH);
				tl.execute();
				tl.raiseExceptionOnError();
			}
		}
		
		public static void main(string [] args)
		{
			new MainEditorTest().run();
		}
	}
}
