/*
 * Reads an XHTML file, replaces each math element with an img element pointing to a PNG rendered
 * by the public services, and writes the result with an XML declaration and doctype in front. Any
 * "${mml}" in an href attribute is replaced with the URL-encoded MathML of the most recent math
 * element seen in document order. Images go to imgformulas beside the output file and are numbered
 * img1.png, img2.png and so on.
 */
using System;
using System.Collections.Generic;
using com.belrabex.std;
using com.belrabex.system;
using com.belrabex.util.xml;
using com.belrabex.editor.services;
namespace com.belrabex.editor.examples {
	public class ExpandMathML {
		private string srcFile;
		private string outFile;
		private int counter = 0;
		public ExpandMathML() {
		}

		/// <summary>
		/// With fewer than two arguments the usage line is printed but the run still goes ahead
		/// using the default paths.
		/// </summary>
		public static void main(string[] args) {
			try {
				ExpandMathML em = new ExpandMathML();
				em.srcFile = "src-haxe/examples/index.src.html";
				em.outFile = "src-haxe/examples/index.html";
				if (args.Length < 2) {
					Console.WriteLine("Usage: <input-file> <output-file>");
				} else {
					em.srcFile = args[0];
					em.outFile = args[1];
				}
				em.run();
			} catch (Exception e) {
				throw new Error(e);
			}
		}

		public void run() {
			Storage readStor = Storage.newStorage(srcFile);
			string index = readStor.read();
			Xml xml = WXmlUtils.parseXML(index);
			iterate(xml);
			string indexString = xml.ToString();
			indexString = "<?xml version=\"1.0\" encoding=\"utf-8\" ?>\n" +
"<!DOCTYPE html PUBLIC \"-//W3C//DTD XHTML 1.0 Strict//EN\" \"http://www.w3.org/TR/xhtml1/DTD/xhtml1-strict.dtd\">\n" + indexString;
			Storage.newStorage(outFile).write(indexString);
			Console.WriteLine("Output file: " + outFile);
		}

		/// <summary>
		/// Walks elements depth first, keeping i as the index of the current child so the img can
		/// take the place of the math element.
		/// </summary>
		public void iterate(Xml xml) {
			if (xml.nodeType == Xml.Element || xml.nodeType == Xml.Document) {
				if (xml.nodeType == Xml.Element) {
					string href = xml.get("href");
					if (href != null && href.Length > 0) {
						string encoded = StringTools.urlEncode(mml);
						string result = href.Replace("${mml}", encoded);
						xml.set("href", result);
					}
				}
				Iterator<Xml> it = xml.iterator();
				var i = 0;
				while (it.hasNext()) {
					Xml node = it.next();
					// After a swap the child list has changed, so the scan of this element
					// restarts from the beginning and the current pass returns; the new img is not
					// named math, so the restarted scan goes past it.
					if (node.nodeName.Equals("math")) {
						mml = node.ToString();
						string imgSrc = renderPNG(node.ToString());
						Xml img = xml.createElement("img");
						img.set("src", imgSrc);
						xml.insertChild(img, i);
						xml.removeChild(node);
						iterate(xml);
						return;
					}
					iterate(node);
					i++;
				}
			}
		}

		/// <summary>
		/// Returns a path relative to the output folder, for example "imgformulas/img1.png", which
		/// is written into the img src.
		/// </summary>
		public string renderPNG(string xml) {
			string folder = "imgformulas";
			string fileName = folder + "/" + getFileName();
			string outFile = getOutputFolder() + "/" + fileName;
			Storage.newStorage(getOutputFolder() + "/" + folder).mkdirs();
			Dictionary<string, string> parameters = new Dictionary<string, string>();
			Dictionary<string, string> customisation = new Dictionary<string, string>();
			Hash<string> customisationHash = Hash<string>.newHash(customisation);
			customisationHash.set("centerbaseline", "false");
			byte[] bytes = PublicServices.getInstance().renderPng(xml, null, customisation, parameters);
			Storage stor = Storage.newStorage(outFile);
			stor.writeBinary(bytes);
			return fileName;
		}

		private string mml = "";
		public string getOutputFolder() {
			return Storage.newStorage(outFile).getParent().ToString();
		}

		/// <summary>
		/// Pre-increment, so the first name is img1.png.
		/// </summary>
		public string getFileName() {
			return "img" + (++counter) + ".png";
		}
	}

}
