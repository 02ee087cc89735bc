/*
 * Writer that shows each formula as a PNG image rendered by the public services with
 * centerbaseline set to false, stored under images in the output folder. A static cache from
 * MathML string to file name is shared by every PNG writer, including the transformation
 * subclasses, so each distinct formula gets one id and one image per run.
 */
using System;
using System.Collections.Generic;
using com.belrabex.editor.services;
using com.belrabex.std;
using com.belrabex.system;
namespace com.belrabex.editor.examples.actions {
	public class PngExampleFile : ExampleFile {
		private static Hash<string> cache = new Hash<string>();
		public PngExampleFile(string name, bool mathml) : base(name, mathml) {
		}

		public override void renderMathml(string m, string p) {
			string fileName = saveServiceImage(m);
			sb.add("<tr>");
			sb.add("<td class=\"src\">");
			if (withMathml) sb.add(p); else sb.add("&lt;math ...");
			sb.add("</td>");
			sb.add("<td class=\"img\">");
			sb.add("<img src=\"images/" + fileName + "\"/>");
			sb.add("</td>");
			sb.add("</tr>");
		}

		/// <summary>
		/// On a miss the file name is the next context id plus ".png"; the image is written only if
		/// CREATE_IMAGES is set, but the name is cached either way. Failures are rethrown wrapped
		/// in Error.
		/// </summary>
		public string saveServiceImage(string xml) {
			string fileName = cache.get(xml);
			if (fileName == null) {
				try {
					string id = newId();
					fileName = id + ".png";
					if (ExampleFile.CREATE_IMAGES) {
						string output = getOutputFolder() + "/images/" + fileName;
						Dictionary<string, string> parameters = new Dictionary<string, string>();
						Dictionary<string, string> customisation = new Dictionary<string, string>();
						Hash<string> customisationHash = Hash<string>.newHash(customisation);
						customisationHash.set("centerbaseline", "false");
						byte[] bytes = PublicServices.getInstance().renderPng(xml, null, customisation, parameters);
						Storage stor = Storage.newStorage(output);
						stor.writeBinary(bytes);
					}
					cache.set(xml, fileName);
				} catch (Exception e) {
					throw new Error(e);
				}
			}
			return fileName;
		}
	}

}
