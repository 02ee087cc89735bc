/*
 * Static console logging switch. Output is suppressed while silent is true, which is the initial
 * state, until setEnabled(true) is called. The int and no-argument overloads go through the string
 * versions.
 */
using System;
namespace com.belrabex.chartparsing
{
	public class Logger
	{
		static bool silent = true;
		
		public static void finest(String str)
		{
			if(!silent)Console.Write(str);
		}
		
		public static void finest(int n)
		{
			finest(""+n);
		}
		
		public static void finest()
		{
			finest("");
		}
		
		public static void finestln(String str)
		{
			if(!silent)Console.WriteLine(str);
		}
		
		public static void finestln(int n)
		{
			finestln(""+n);
		}
		
		public static void finestln()
		{
			finestln("");
		}
		
		public static void setEnabled(Boolean b)
		{
			silent = !b;
		}
	}
}
