/*
 * Builds the editor model used by the tests. When the static js flag is set, it resolves
 * JavaJsEditorModelBuilder by name and calls its newEditorModel through reflection. Otherwise it
 * returns EditorModel.getNewInstance() and wraps any exception in Error.
 */
using System;
using com.belrabex.std;

namespace com.belrabex.editor.tester
{
	public class TestEditorModelBuilder
	{
		public static bool js = false;

		public static EditorModelInterface newEditorModel()
		{
			if(js)
			{
				System.Type type = com.belrabex.std.Type.resolveClass("com.belrabex.editor.tester.JavaJsEditorModelBuilder");
				object obj = type.Assembly.CreateInstance(type.FullName);
				object method = Reflect.field(obj,"newEditorModel");
				return (EditorModelInterface)Reflect.callMethod(obj, method, null);
			}
			else
			{
				try{ return EditorModel.getNewInstance(); }
				catch(Exception e) { throw new Error(e); }
			}
		}
	
	}
}
