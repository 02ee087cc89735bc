/*
 * Returns a new EditorImage on every call to newImage.
 */
using com.belrabex.util.test;
using com.belrabex.std;
using com.belrabex.javaEditor;

namespace com.belrabex.editor.tester
{
	public class ImageBuilder
	{
		public ImageBuilder()
		{
		}
		
		public EditorImage newImage()
		{
			return new EditorImage();
		}
	}
}
