using System;
using StringBuffer = com.belrabex.std.StringBuf;
using com.belrabex.tokens;
using com.belrabex.std;

namespace com.belrabex.chartparsing
{
	/// <summary> TopDownParser constructs edges iterating over the grammar's rules from the goal
	/// to the terminal tokens.
	/// 
	/// </summary>
	public abstract class TopDownParser
	{
		public Array<object> ambiguitiesHandlerChain = new Array<object>();
		public Array<object> ruleFilterHandlerChain = new Array<object>();
		public CategoryChooser cc = new CategoryChooser();
		
		public abstract Chart getChart();
		
		public abstract Tokens getTokens();
		
		public abstract ParserResult getResultTree();
		
		public abstract Grammar getGrammar();
		
		/// <summary>Parses recursively the indicated tokens</summary>
		/// <param name="t">The root of the tokens to parse</param>
		public abstract void parse(Tokens t);

		/// <summary> returns the goal</summary>
		/// <returns> the goal
		/// </returns>
		public abstract int getGoal();

		/// <summary> Shows general statistics of the parsing</summary>
		public abstract void showStatistics();

		/// <summary>
		/// Adds a terminal edge from i to i+1 for each category of each token. When the grammar has
		/// an "empty" category, it also adds an empty edge from i to i.
		/// </summary>
		public void  lexicalLookup(Tokens tokens)
		{
			Object o;
			int i, variable, integer, empty;
			Array<Object> vector = tokens.getVector();
			Grammar g = getGrammar();
			variable = g.getCategoryByName("variable");
			integer = g.getCategoryByName("integer");
			empty = g.getCategoryByName("empty");

			for (i = 0; i < vector.Length; i++)
			{
				o = vector.get(i);
				int[] cat = cc.getCategories(o, g);
				// A token with no category stops the parse at once, with an error that points to
				// that token.
				if (cat == null)
				{
					Array<Object> trace = new Array<Object>();
					String errorMsg = ParserResult.getNiceError(trace, tokens, i, i + 1, null, null);
					ChartParsingException cpe = new ChartParsingException(errorMsg, trace);
					throw cpe;
				}
				for (int j = 0; j < cat.Length; j++)
					addTerminal(i, i + 1, cat[j]);

				if (empty >= 0)
					addTerminal(i, i, empty);
			}
		}

		public abstract void addTerminal(int i, int j, int category);
		
		/// <summary> Factory method that returns a topdown parser that implements the TopDownParser interface.</summary>
		/// <param name="g">that will be used in parsing process
		/// </param>
		/// <returns> a topdown parser.
		/// </returns>
		public static TopDownParser newTopDownParser(Grammar g, String goal)
		{
			return new TopDownParser2(g, goal);
		}
		
		public void setAmbiguitiesHandler(AmbiguitiesHandler handler)
		{
			// A newly set handler is tried before those added earlier, and the first handler that
			// decides wins.
			this.ambiguitiesHandlerChain.insert(0, handler);
		}
		
		public void setRuleFilterHandler(RuleFilterHandler handler)
		{
			// Filters are also added at the front of the chain. If no filter decides, the rule is
			// accepted.
			this.ruleFilterHandlerChain.insert(0, handler);
		}
		
		public void setCategoryChooser(CategoryChooser cc)
		{
			this.cc = cc;
		}
		
		public int disambiguate(Edge e0, Edge e1)
		{
			int n = this.ambiguitiesHandlerChain.Length;
			for (int i = 0; i < n; i++)
			{
				AmbiguitiesHandler ah = (AmbiguitiesHandler) this.ambiguitiesHandlerChain.get(i);
				int ret;
				ret = ah.disambiguate(e0, e1, this);
				if (ret != Constants.UNKNOWN)
					return ret;
			}
			return Constants.UNKNOWN;
		}
		
		public Boolean filter(Rule r)
		{
			int n = this.ruleFilterHandlerChain.Length;
			for (int i = 0; i < n; i++)
			{
				RuleFilterHandler rfh = (RuleFilterHandler) this.ruleFilterHandlerChain.get(i);
				int ret;
				ret = rfh.filter(r, this);
				if (ret != Constants.UNKNOWN)
					return ret == 1;
			}
			return true;
		}

		public virtual String tokensToString()
		{
			StringBuffer sb = new StringBuffer();
			Tokens tok = this.getTokens();
			
			if (tok == null)
				return "";
			
			Array<Object> vector = tok.getVector();
			
			if (vector == null)
				return "";
			
			for (int i = 0; i < vector.Length; i++)
			{
				// Each token is printed with its span, for example "(0,1) sin".
				sb.add("(" + i + "," + (i + 1) + ") ");
				sb.add(vector.get(i));
				sb.add("\n");
			}
			return sb.ToString();
		}
	}
}
