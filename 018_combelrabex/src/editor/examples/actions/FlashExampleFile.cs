/*
 * Writer that embeds each formula as a Flash movie rendered by the public services into the images
 * folder, emitting object and embed markup sized from a FlashFile. A static cache keyed by the
 * MathML string is shared by every instance, so both variants and any repeated formula reuse one
 * file and one id.
 */
using System;
using System.Collections.Generic;
using com.belrabex.editor.services;
using com.belrabex.std;
using com.belrabex.system;
namespace com.belrabex.editor.examples.actions {
	public class FlashExampleFile : ExampleFile {
		private static Hash<FlashFile> cache = new Hash<FlashFile>();
		public FlashExampleFile(string name, bool mathml) : base(name, mathml) {
		}

		public override void renderMathml(string m, string p) {
			FlashFile file = saveSWFImage(m);
			sb.add("<tr>");
			sb.add("<td class=\"src\">");
			if (withMathml) sb.add(p); else sb.add("&lt;math ...");
			sb.add("</td>");
			sb.add("<td class=\"img\">");
			sb.add(getFlashScript(file));
			sb.add("</td>");
			sb.add("</tr>");
		}

		/// <summary>
		/// The object element and the embed nested inside it both get the same movie path and size,
		/// taken from the FlashFile.
		/// </summary>
		private string getFlashScript(FlashFile file) {
			string obj = "<object classid=\"clsid:d27cdb6e-ae6d-11cf-96b8-444553540000\" width=\"" + file.width + "\" height=\"" + file.height + "\" codebase=\"http://fpdownload.macromedia.com/pub/shockwave/cabs/flash/swflash.cab#version=8,0,0,0\" id=\"f1\" align=\"middle\">";
			obj += "<param name=\"allowScriptAccess\" value=\"sameDomain\" />";
			obj += "<param name=\"movie\" value=\"" + file.name + "\" />";
			obj += "<param name=\"quality\" value=\"high\" />";
			obj += "<param name=\"bgcolor\" value=\"#ffffff\" />";
			obj += "<embed src=\"" + file.name + "\" width=\"" + file.width + "\" height=\"" + file.height + "\" quality=\"high\" bgcolor=\"#ffffff\" name=\"f1\" align=\"middle\" allowScriptAccess=\"sameDomain\" type=\"application/x-shockwave-flash\" pluginspage=\"http://www.macromedia.com/go/getflashplayer\" />";
			obj += "</object>";
			return obj;
		}

		/// <summary>
		/// On a cache miss a new id comes from the context and the size is fixed at 200 by 50. The
		/// file is written only when CREATE_IMAGES is set, but the entry is cached either way. Any
		/// failure is rethrown wrapped in Error.
		/// </summary>
		private FlashFile saveSWFImage(string xml) {
			FlashFile file = cache.get(xml);
			if (file == null) {
				try {
					string id = ct.newId();
					file = new FlashFile();
					string fileName = id + ".swf";
					file.width = 200;
					file.height = 50;
					if (ExampleFile.CREATE_IMAGES) {
						string output = ct.getOutputFolder() + "/images/" + fileName;
						Dictionary<string, string> parameters = new Dictionary<string, string>();
						byte[] bytes = PublicServices.getInstance().renderSwf(xml, null, null, parameters);
						Storage stor = Storage.newStorage(output);
						stor.writeBinary(bytes);
					}
					file.name = "images/" + fileName;
					cache.set(xml, file);
				} catch (Exception e) {
					throw new Error(e);
				}
			}
			return file;
		}
	}

}
