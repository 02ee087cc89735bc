/*
 * Process entry point that passes its arguments to MainEditorTest.main.
 */
namespace com.belrabex.editor.tester
{
	public class MainCSharp
	{
		public static void Main (string[] args)
		{
			MainEditorTest.main(args);
		}
	}
}
