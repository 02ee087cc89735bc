/*
 * Program entry that runs another class. The first argument names the type, and the remaining
 * arguments go as one string array to that type's public method named main.
 */
using System;
using System.Reflection;

namespace com.belrabex.system
{
    public class Starter
    {
        public static void Main(string[] args)
        {
            if (args.Length == 0)
            {
                throw new Exception("Missing argument for main start class.");
            }
            else
            {
                // Drops the class name, so arguments "a.B", "x", "y" call main with "x" and "y".
                string[] params_args = new string[args.Length - 1];
                Array.Copy(args, 1, params_args, 0, params_args.Length);

                // Needs a namespace-qualified name, assembly-qualified when the type is outside
                // this assembly and the core library.
                Type cls = Type.GetType(args[0]);
                if (cls == null)
                {
                    throw new Exception("Missing class " + args[0]);
                }

                // The lookup is case-sensitive and public-only, so a method named Main is not
                // found; the null target below requires main to be static.
                MethodInfo method = cls.GetMethod("main");
                if (method == null)
                {
                    throw new Exception("Missing Main for class " + args[0]);
                }

                method.Invoke(null, new object[] { params_args });
            }
        }
    }
}
