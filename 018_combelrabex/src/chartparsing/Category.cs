/*
 * Holds a grammar category name and a public id. It equals a plain string with the same name; any
 * other object is compared by the base reference equality.
 */
using System;
using com.belrabex.chartparsing;
using com.belrabex.tokens;
using com.belrabex.std;


namespace com.belrabex.chartparsing {
	
	public class Category{
		
		public int id;
		public string name;
		
		
		public Category(string name) {
			this.name = name;
		}
		
		
		public override bool Equals(object o) {
			if (o is string) {
				return name.Equals(o);
			}
			else {
				return base.Equals(o);
			}
		}
		
		
		public override string ToString() {
			return name;
		}
	}
}
