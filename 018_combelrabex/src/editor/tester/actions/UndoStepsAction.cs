/*
 * Checks undo and redo with undoSteps = n. It records the current MathML, undoes n times and then
 * redoes n times, asserting the final MathML equals the recorded one.
 */
using com.belrabex.editor.tester;
using com.belrabex.std;

namespace com.belrabex.editor.tester.actions
{
	public class UndoStepsAction : Action
	{
		private int undoSteps;
		
		public UndoStepsAction()
		{
		}
		
		
		public void doAction (EditorTest t) 
		{
			string initial = EditorTest.editor.getMathML();	
			
			//undo edition
			int i=0;
			
			// The first n-1 undos must leave a formula. The last undo must restore t.content, or
			// an empty formula when content is null. For n=3: two undos, a non-empty check, a
			// third undo, then the comparison.
			for ( ; i < this.undoSteps - 1; i++) {
				EditorTest.editor.action("undo");
			}
			
			t.ass.testAssert(!EditorTest.editor.isFormulaEmpty(), "Expected a formula but empty found.");
			EditorTest.editor.action("undo");
			if (t.content == null) t.ass.testAssert(EditorTest.editor.isFormulaEmpty(), "Expected empty formula but found " + EditorTest.editor.getMathML());
			else t.ass.testAssertXML(t.content, EditorTest.editor.getMathML(), "Original content (expected)", "Content after undo", " (step 1, id = " + t.id + ") ");
			
			//redo edition
			i=0;
			for ( ; i < this.undoSteps; i++) {
				EditorTest.editor.action("redo");
			}
			
			string final = EditorTest.editor.getMathML();
			
			t.ass.testAssertXML(initial, final, "Final content (expected)", "Content after redo", " (step 2, id = " + t.id + ") ");	
		}
		
		public void setValue (string str) 
		{
			this.undoSteps = Std.parseInt(str);
		}
	}
}
