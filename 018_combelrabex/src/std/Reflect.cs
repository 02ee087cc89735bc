/*
 * Reflection helpers: field looks up a public field or method by name, and callMethod invokes the
 * method it returned.
 */
using System;
using System.Reflection;

namespace com.belrabex.std {
	public class Reflect {
		public static object field(object obj, string field) {
			object found = obj.GetType().GetField(field);
			if (found == null) {
				// A method is tried only when no public field has the name; GetMethod throws when
				// that name is overloaded.
				found = obj.GetType().GetMethod(field);
			}
			return found;
		}

		public static object callMethod(object obj, object objMethod, Array<object> arr) {
			try {
                MethodInfo method = (MethodInfo)objMethod;
                // A null argument array counts as no arguments.
                object[] args = new object[arr == null ? 0 : arr.Length];
                for (int i = 0; i < args.Length; i++) args[i] = arr[i];
                return method.Invoke(obj, args);
			} catch (Exception e) {
				throw e;
			}
		}
	}
}
