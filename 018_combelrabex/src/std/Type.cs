/*
 * Reflection helpers for type names, instance creation and method listing. resolveClass looks a
 * type up by name and, when that fails, searches the assembly of the last type passed to addType.
 */
using System;
using System.Reflection;
using com.belrabex.std;

namespace com.belrabex.std {
	public class Type {
		
		public static System.Type getClass (object o)
		{
			return o.GetType ();
		}
		
		public static string getClassName (System.Type cls)
		{
			return cls.Name;
		}

		public static object createInstance (System.Type cls, Array<object> args)
		{
			try {
                if (args != null && args.Length > 0)
                {
                    object[] obj = new object[args.Length];
                    args.copyInto(obj);
                    // Arguments choose a constructor by their runtime types; any failure, such as
                    // no matching constructor, is rethrown wrapped in Error.
                    return Activator.CreateInstance(cls, obj);
                }
                return Activator.CreateInstance(cls);
			} catch (Exception e) {
				throw new Error (e);
			}
		}

		/// <summary>
		/// Returns the names of public methods, inherited ones included, with one entry per
		/// overload; fields are not read.
		/// </summary>
		public static Array<string> getInstanceFields (System.Type cls)
		{
			MethodInfo[] methods = cls.GetMethods();
			Array<string> retval = new Array<string>();
			for (int i = 0; i < methods.Length; i++) {
				retval.push(methods[i].Name);
			}
			return retval;
		}

		/// <summary>
		/// Holds only the latest type given to addType; each call replaces it.
		/// </summary>
		private static System.Type type;
		public static void addType (System.Type t)
		{
			type = t;
		}
		
		public static System.Type resolveClass(string name)
		{
			// A plain name finds types only in the current assembly and the core library; the
			// registered type's assembly is tried next, and null is returned when both fail.
			System.Type r = System.Type.GetType(name, false);
			if (r == null) {
				if (type != null) {
					Assembly a = Assembly.GetAssembly(type);
					r = a.GetType(name, false);
				}
			}
			return r;
		}
	}
}
