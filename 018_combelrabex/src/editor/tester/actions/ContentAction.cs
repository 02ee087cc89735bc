using System;
using com.belrabex.javaEditor;
using com.belrabex.std;

namespace com.belrabex.editor.tester.actions
{
	/// <summary>
	/// Action to change the EditorModelInterface content.
	/// This action also tests the getMathML Method.
	/// </summary>
	public class ContentAction:Action
	{
		/// <summary>
		/// The MathML input String.
		/// </summary>
		private string content;

		/// <summary>
		/// The constructor
		/// </summary>
		public ContentAction()
		{}

		/// <summary>
		/// Sets the MathML content.
		/// </summary>
		/// <param name="str">The MathML string.</param>
		public void setValue(string str)
		{
			this.content = str;
		}

		/// <summary>
		/// Prepares the model for a recalculation. The model will use the contents
		/// of the file.</summary>
		/// <param name="t">The EditorTest that must do the action.</param>
		public void doAction(EditorTest t)
		{
			try
			{
				t.content = content;
				EditorTest.editor.setMathML(content);
				
				ImageAction imaction = new ImageAction();
				imaction.doAction(t);
				
				GetXmlAction getXmlAction = new GetXmlAction();
				getXmlAction.setValue(content);
				getXmlAction.doAction(t);
				
			}
			catch (Exception e)
			{
				throw new com.belrabex.std.Error(e);
			}
		}
	}
}
