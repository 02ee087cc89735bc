using System;
namespace com.belrabex.chartparsing
{

	public class Terminal
	{
		public int id;
		public Object value;
		
		/// <summary>
		/// A null type means the terminal matches one fixed value. A non-null type marks a terminal
		/// that matches a whole class of values.
		/// </summary>
		public System.Type javaClass;
		/// <summary> String representation of the terminal's value</summary>
		public override string ToString()
		{
			// This throws if the value is null.
			return value.ToString();
		}
		
		public Boolean isSingleton()
		{
			return javaClass == null;
		}
	}
}
