using System;
using com.belrabex.std;
namespace com.belrabex.chartparsing
{

	/// <summary> Holds the complete and uncomplete edges of a given vertices pair</summary>
	public class SymbolNode
	{
		public EdgeArray complete;
		public EdgeArray uncomplete;
		public Boolean considered;
		
		public SymbolNode()
		{
			complete = new EdgeArray();
			uncomplete = new EdgeArray();
		}
	}
}
