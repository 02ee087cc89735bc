/*
 * Plain holder for a rendered Flash file's relative path and its pixel width and height.
 */
namespace com.belrabex.editor.examples {
	public class FlashFile {
		public string name;
		public int width;
		public int height;
		public FlashFile() {
		}
	}

}
