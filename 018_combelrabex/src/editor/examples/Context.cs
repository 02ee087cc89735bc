/*
 * Holds the list of example-file writers and passes each page step (begin, tableHeaders,
 * renderMathml, end, save) to every writer, in the order they were added. The constructor creates
 * the output folder and its images subfolder up front, so writers can save pages and images there
 * without checking first. newId hands out names built from the current name plus a running
 * counter.
 */
using System;
using com.belrabex.editor.examples.actions;
using com.belrabex.std;
using com.belrabex.system;
namespace com.belrabex.editor.examples {
	public class Context {
		private int id;
		private Array<ExampleFile> efs = new Array<ExampleFile>();
		private string name = "";
		public Context() {
			Storage output = Storage.newStorage(getOutputFolder());
			output.mkdirs();
			Storage imagesFolder = Storage.newStorageWithParent(output, "images");
			imagesFolder.mkdirs();
		}

		/// <summary>
		/// The counter is never reset by setName, so ids stay distinct across test files; with name
		/// "a" and id 3 this returns "a3" and leaves id at 4.
		/// </summary>
		public string newId() {
			return "" + name + (id++);
		}

		public string getOutputFolder() {
			return "src-haxe/examples/gallery";
		}

		public void setName(string name) {
			this.name = name;
		}

		public string getName() {
			return name;
		}
		public void begin() {
			for (int i = 0; i < efs.Length; i++) {
				efs[i].begin();
			}
		}

		public void end() {
			for (int i = 0; i < efs.Length; i++) {
				efs[i].end();
			}
		}
		public void save() {
			for (int i = 0; i < efs.Length; i++) {
				efs[i].save();
			}
		}
		public void tableHeaders(string name) {
			for (int i = 0; i < efs.Length; i++) {
				efs[i].tableHeaders(name);
			}
		}
		/// <summary>
		/// The writer gets this context immediately, because its file names and ids are read from
		/// the context.
		/// </summary>
		public void addExampleFile(ExampleFile ef) {
			efs.push(ef);
			ef.setContext(this);
		}
		public void renderMathml(string m, string p) {
			for (int i = 0; i < efs.Length; i++) {
				efs[i].renderMathml(m, p);
			}
		}
	}

}
