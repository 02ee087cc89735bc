/*
 * Collects the outcome of one test's checks. Each check method raises n, and each failure raises
 * errors and pushes an HTML message onto v, which a report prints later. XML and image failures
 * also write evidence files (a comparison page, the two inputs, difference images) under
 * basePath/output/id through getFile, and link to them in the message by relative path. getFile
 * and the save helpers share the fullFile and relativeFile fields, so each save reads relativeFile
 * right after its own getFile call. The directories must be set before the first failing check,
 * because paths are built from them when a file is saved.
 */
using System;

namespace com.belrabex.util.test {
	public class Assertions {
		/// <summary>
		/// Static and shared by every instance, so file numbers keep rising across all tests in the
		/// process and names never repeat within one directory.
		/// </summary>
		static int counter = 0;
		public System.String id;
		public System.String output = ".";
		public System.String basePath = ".";
		private System.String fullFile;
		private System.String relativeFile;
		public int n;
		public int errors;
		/// <summary>
		/// Failure messages in order of failure; each may contain HTML links or images.
		/// </summary>
		public com.belrabex.std.Array<System.String> v = new com.belrabex.std.Array<System.String>();

		public virtual void setOutputDir(System.String output) {
			this.output = output;
		}
		public virtual void setBaseDir(System.String basePath) {
			this.basePath = basePath;
		}
		public virtual void setId(System.String id) {
			this.id = id;
		}
		public virtual void testAssert(bool b, System.String message) {
			n++;
			if(!b) {
				errors++;
				v.push(message);
			}
		}
		/// <summary>
		/// Parses both strings and compares the trees. On a mismatch it saves the merged HTML view
		/// and both raw inputs; first and second are the captions shown in green and red above the
		/// merged tree.
		/// </summary>
		public virtual void testAssertXML(System.String str1, System.String str2, System.String first, System.String second, System.String message) {
			n++;
			com.belrabex.util.test.XmlComparer xc = new com.belrabex.util.test.XmlComparer();
			com.belrabex.std.Xml xml1 = com.belrabex.util.xml.WXmlUtils.parseXML(str1);
			com.belrabex.std.Xml xml2 = com.belrabex.util.xml.WXmlUtils.parseXML(str2);
			if(!xc.compare(xml1, xml2)) {
				errors++;
				System.String html = saveFile(wrapHtml(xc.detail(first, second)), ".html");
				System.String @ref = saveFile(str1, ".xml");
				System.String res = saveFile(str2, ".xml");
				v.push("For id="+id+". "+message+" <a href='" + (html) + "'>Comparison</a> <a href='" + (@ref) + "'>File1</a> <a href='" + (res) + "'>File2</a>");
			}
		}
		private System.String wrapHtml(System.String html) {
			return "<html><head><META http-equiv=\"Content-Type\" content=\"text/html; charset=UTF-8\"></head><body>"+html+"</body></html>";
		}
		private System.String saveFile(System.String str, System.String ext) {
			getFile(ext);
			com.belrabex.system.Storage file = com.belrabex.system.Storage.newStorage(fullFile);
			file.write(str);
			return relativeFile;
		}
		/// <summary>
		/// file1 is the reference and file2 the result, and the branches are tried in order. A
		/// missing result always fails. Otherwise, when the images.create property is "true", the
		/// result is saved over the reference and the check passes. Otherwise a missing reference
		/// fails, and otherwise pixel comparison decides.
		/// </summary>
		public virtual void testAssertImages(System.String file1, System.String file2, System.String message) {
			n++;
			bool create;
			System.String createProperty = com.belrabex.std.Std.getProperty("com.belrabex.util.test.assertions.images.create");
			create = createProperty != null && com.belrabex.std.StdBoolean.valueOf(createProperty.Equals("true")).booleanValue();
			com.belrabex.system.Storage result = com.belrabex.system.Storage.newStorage(file2);
			com.belrabex.system.Storage reference = com.belrabex.system.Storage.newStorage(file1);
			com.belrabex.system.ImageForTest img2 = result.exists() ? new com.belrabex.system.ImageForTest() : null;
			if(img2 != null) {
				img2.read(file2);
			}

			com.belrabex.system.ImageForTest img1 = reference.exists() ? new com.belrabex.system.ImageForTest() : null;
			if(img1 != null) {
				img1.read(file1);
			}

			if(!result.exists()) {
				errors++;
				System.String r = "Missing file " + file2;
				if(img1 != null) {
					System.String rel = saveImage(img1);
					r += " <img src='" + (rel) + "'/>";
				}
				v.push(r);
			} else if(create) {
				img2.save(file1);
				System.Console.WriteLine("Output file: " + file1);
			} else if(!reference.exists()) {
				errors++;
				System.String r = "Missing file " + file1;
				if(img2 != null) {
					System.String rel = saveImage(img2);
					r += " <img src='" + (rel) + "'/>";
				}
				v.push(r);
			} else if(!img1.compareImage(img2)) {
				errors++;
				// difference returns null when the sizes differ, and the message then says so
				// instead of showing an image.
				com.belrabex.system.ImageForTest img3 = img1.difference(img2);
                System.String diff;
				if(img3 != null) {
					System.String rel = saveImage(img3);
					diff = " <img src='" + (rel) + "'/>";
				} else {
					diff = " different sizes ";
				}
				// Both inputs are read again and saved as new numbered PNGs in the report folder,
				// so the message links to these copies rather than to the original paths.
				System.String rel1 = saveImageFile(file1);
				System.String rel2 = saveImageFile(file2);
				v.push("For id="+id+". "+message+diff+" <img src='" + (rel1) + "'/> <img src='" + (rel2) + "'/>");
			}
		}
		private System.String saveImage(com.belrabex.system.ImageForTest img) {
			img.save(getFile(".png"));
			return relativeFile;
		}
		private System.String saveImageFile(System.String name) {
			com.belrabex.system.ImageForTest img = new com.belrabex.system.ImageForTest();
			img.read(name);
			return saveImage(img);
		}
		/// <summary>
		/// Creates the directory first, then builds both names from the shared counter. Example:
		/// basePath "results", output "t1.xml", id "a", counter 3 and ext ".png" give fullFile
		/// "results/t1.xml/a/3.png" and relativeFile "t1.xml/a/3.png". The relative form leaves out
		/// basePath because the report page is written inside basePath.
		/// </summary>
		public virtual System.String getFile(System.String ext) {
			System.String storageDir = basePath + "/" + output + "/" + id;
			com.belrabex.system.Storage store = com.belrabex.system.Storage.newStorage(storageDir);
			store.mkdirs();
			fullFile = basePath + "/" + output + "/" + id + "/" + counter + ext;
			relativeFile = output + "/" + id + "/" + counter + ext;
			counter++;
			return fullFile;
		}
		/// <summary>
		/// Records a failure without counting a check, so errors can exceed n.
		/// </summary>
		public virtual void addError(System.String s) {
			errors++;
			v.push(s);
		}
		public virtual void testCount() {
			n++;
		}
        /// <summary>
        /// Path from the latest getFile call, relative to basePath.
        /// </summary>
        public System.String getRelativeFile() {
            return relativeFile;
        }

    }
}
