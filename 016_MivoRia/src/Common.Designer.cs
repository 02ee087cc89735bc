namespace MivoRia
{
	using System;
	
	[global::Microsoft.VisualBasic.CompilerServices.StandardModuleAttribute()]
	internal sealed class Common
	{
		
		internal static string g_StandardsPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\\AlvaTra\\Standards";
		
		internal static string g_CustomStandardsPath = Turning.Repository.Repository.CustomStandardsDirectory;
		
		public static object DisplayString(string Message)
		{
			return Message;
		}
		
		public static string DisplayString(string Message, string Param1)
		{
			return Message.Replace("{1}", Param1);
		}
		
		public static string DisplayString(string Message, string Param1, string Param2)
		{
			return Message.Replace("{1}", Param1).Replace("{2}", Param2);
		}
		
		public static string DisplayString(string Message, string Param1, string Param2, string Param3)
		{
			return Message.Replace("{1}", Param1).Replace("{2}", Param2).Replace("{3}", Param3);
		}
	}
}
