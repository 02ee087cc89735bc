/*
 * Runs one editor test case. It keeps a list of action objects in the order they were added.
 * test() binds the assertions, prepares the shared static editor model, resets it and runs each
 * action against this test. The editor model is reused across tests unless the JS flag or the
 * running thread has changed. Each test replaces the previous one as the editor's listener, so
 * caretPositionChanged keeps currentStyles in step with the caret. Any exception during the run is
 * rethrown wrapped in Error.
 */
using System;
using System.Threading;
using com.belrabex.util.test;
using com.belrabex.std;
using com.belrabex.editor.tester.actions;


namespace com.belrabex.editor.tester
{
	public class EditorTest : Test, EditorListener
	{
		public const string xmlns = "xmlns=\"http://www.w3.org/1998/Math/MathML\"";
		
		public string imagesDir;
		public string tmpImagesDir;
		public string content;

		public static EditorModelInterface editor;
		
		/// <summary>
		/// Stored as Object and cast in test(), so every entry must be a tester actions.Action.
		/// </summary>
		private Array<Object> actions = new Array<Object>();
		public Assertions ass;
		public string id;

		/// <summary>
		/// Thread that built the shared editor; a test running on another thread gets a fresh
		/// editor.
		/// </summary>
		private static  Thread thread;
		private static EditorTest previous;

		/// <summary>
		/// Value of TestEditorModelBuilder.js when the shared editor was built; a change forces a
		/// rebuild.
		/// </summary>
		public static Boolean withJs = false; 

		public BoxStyleInterface currentStyles;
		
		public EditorTest()
		{
			this.imagesDir = "tests/editor-tests" + "/" + "img";
			this.tmpImagesDir = "tmp/tests/editor-tests/img";
			// With the property set to "x", the paths become "tests/editor-tests/img.x" and
			// "tmp/tests/editor-tests/img.x".
			string qn = Std.getProperty("com.belrabex.util.test.qualifyName");
			if(qn != null && qn.Length > 0)
			{
				tmpImagesDir = tmpImagesDir + "." + qn;
				imagesDir = imagesDir + "." + qn;
			}
		}
		
		public void setId(string id)
		{
			this.id = id;
		}
		
		public string getId()
		{
			return this.id;
		}

		public void test(Assertions ass)
		{
			this.ass = ass;
			ass.setId(this.id);
			try {
				// initEditor runs before reset so the reset applies to the editor this test now
				// listens to.
				initEditor(this);
				editor.reset();
				for (int i = 0; i < actions.Length; i++)
				{
					com.belrabex.editor.tester.actions.Action action = (com.belrabex.editor.tester.actions.Action) actions[i];
					action.doAction(this);
				}
			}
			catch(Exception e){
				throw new Error(e);
			}
		}

		public static void main(String [] args)
		{
			new MainEditorTest().run();
		}

		public void addObject(Object obj)
		{
			actions.push(obj);
		}
		
		private static void initEditor(EditorTest et)
		{
			// The previous test is detached first, so only the current test receives editor
			// events.
			if(editor != null && previous != null) editor.removeEditorListener(previous);
			if(editor == null || withJs != TestEditorModelBuilder.js || thread != Thread.CurrentThread) 
			{
				editor = TestEditorModelBuilder.newEditorModel();
				thread = Thread.CurrentThread;
				withJs = TestEditorModelBuilder.js;
				editor.setDefaultStyles(editor.getDesiredDefaultStyles());
			}
			editor.addEditorListener(et);
			previous = et;
		}
		
		public void caretPositionChanged(EditorModelInterface editorModelInterface)
		{
			this.currentStyles = editorModelInterface.getCurrentStyles();
		}
		
		public void clipboardChanged(EditorModelInterface editorModelInterface)
		{
			
		}
		
		public void contentChanged(EditorModelInterface editorModelInterface)
		{
			
		}
		
		public void styleChanged(EditorModelInterface editorModelInterface)
		{
		}
		public String removeNamespace(String str)
		{
			// Only the first occurrence, preceded by a space, is removed: "<math xmlns=...>"
			// becomes "<math>". The +1 also drops that space.
			int idx = str.IndexOf(" " + EditorTest.xmlns);
			if (idx > 0)
			{
				str = str.Substring(0, idx) + str.Substring(idx + EditorTest.xmlns.Length+1);
			}
			return str;
		}
		
		public void mathmlSetted(EditorModelInterface editorModelInterface)
		{
			
		}
	}
}
