/*
 * A grammar production. lhs is the category id, and rhs holds symbol ids, where values below
 * Grammar.FIRST_TERMINAL_ID are non-terminals. properties carries string-keyed settings such as
 * priority, transformation or optional, which the handlers and converters read. The table is
 * created on the first setProperty; until then reads go to one shared table that Rule itself never
 * writes.
 */
using System;
using com.belrabex.std;

namespace com.belrabex.chartparsing
{

	public class Rule
	{
		public int id;
		public int lhs;
		public String lhsname;
		public int[] rhs;
		public String[] rhsnames;
		public int precedence;

		private static Hash<Object> staticProperties = new Hash<Object>();
		public Hash<Object> properties;
		public Boolean isOptional;
		
		public Rule(int lhs, int[] rhs, int prec)
		{
			this.lhs = lhs;
			this.rhs = rhs;
			this.precedence = prec;
			this.isOptional = false;
		}
		
		public Rule(int lhs, String lhsname, int[] rhs, String[] rhsnames, int prec)
		{
			this.lhs = lhs;
			this.rhs = rhs;
			this.precedence = prec;
			this.isOptional = false;
			this.lhsname = lhsname;
			this.rhsnames = rhsnames;
		}
		
		public void  setProperty(String name, Object value)
		{
			this.buildPropertyImpl().set(name, value);
			// Any value stored under "optional" marks the rule optional.
			if (name.Equals("optional"))
			{
				this.isOptional = true;
			}
		}
		
		/// <summary>Returns the indicated rule's property </summary>
		/// <param name="name">The name of the requested property</param>
		public Object getProperty(String name)
		{
			return this.getPropertyImpl().get(name);
		}
		
		private Hash<Object> getPropertyImpl()
		{
			return this.properties != null? this.properties:staticProperties;
		}
		
		private Hash<Object> buildPropertyImpl()
		{
			if (this.properties == null)
				this.properties = new Hash<Object>();
			return this.properties;
		}
		
		/// <summary>
		/// Returns null until a property has been set, unlike getProperty, which falls back to the
		/// shared table.
		/// </summary>
		public Hash<Object> getProperties()
		{
			return this.properties;
		}
		
		public static Boolean isNonTerminal(int n)
		{
			return n < Grammar.FIRST_TERMINAL_ID;
		}
	}
}
