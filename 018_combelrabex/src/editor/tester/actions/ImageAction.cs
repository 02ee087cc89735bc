/*
 * Test step that lays out the current formula, paints it into an image sized to fit, saves it as a
 * PNG in the temporary images directory and compares it with a reference image of the same name.
 */
using com.belrabex.javaEditor;
using com.belrabex.settings;
using com.belrabex.std;

namespace com.belrabex.editor.tester.actions
{
	/// <summary>Recalc and build the image.</summary>
	public class ImageAction:Action
	{
		/// <summary>Is the platform winxp?</summary>
		private bool winxp=false;		

		/// <summary>Constructor</summary>
		public ImageAction()
		{
		}
		/// <summary>Edit winxp</summary>
		public void setWinxp(string b)
		{
			winxp=StdBoolean.valueOf(b).booleanValue();
		}
		/// <summary>Do the action. </summary>
		/// <param name="t">The EditorTest that must do the action.</param>
		public void doAction(EditorTest t)
		{
			try
			{		
				EditorImage image=new EditorImage();
			    // The 1x1 image only supplies a graphics context so recalc can measure the
			    // formula; the image is recreated at full size afterwards.
			    image.create(1,1);
			    GraphicsContext graphics=image.getGraphics();
                EditorTest.editor.recalc(graphics);
				if (Std.getProperty("com.belrabex.editor.tester.testSWF") != null)
				{
					string class_ = "com.belrabex.editor.tester.actions.JavaSWFImageAction";
					System.Type classObject = Type.resolveClass(class_);
					if (classObject == null)
					{
						throw new com.belrabex.std.Error("Class " + class_ + " not found.");
					}

                    // When that system property is set, a class loaded by name takes over: its
                    // doAction gets this action and the test, and the PNG path below is skipped.
                    object instance = classObject.Assembly.CreateInstance(classObject.FullName);
                    object method = Reflect.field(instance, "doAction");
                    Array<object> args = new Array<object>();
                    args.push(this);
                    args.push(t);
                    Reflect.callMethod(instance, method, args);
                    return;
				}
				image.create(EditorTest.editor.getFormulaWidth(),EditorTest.editor.getFormulaHeight());
				graphics=image.getGraphics();
				EditorTest.editor.paint(graphics);
				string id=t.id;
				// The .xp suffix needs both setWinxp("true") and a matching platform check, so id
				// "a" becomes "a.xp.png".
				if (winxp && PlatformSettings.isWinXP())
				{
					id+=".xp";
				}
				id+=".png";
				string imagesPath=t.tmpImagesDir+"/"+id;
				image.save(imagesPath);
				string imgOriPath=t.imagesDir+"/"+id;
				t.ass.testAssertImages(imgOriPath,imagesPath,"");
			}
			catch (System.Exception e)
			{
				throw new com.belrabex.std.Error(e);
			}
		}
	}
}
