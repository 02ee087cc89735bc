/*
 * Wraps a filled chart to answer questions about one parse: whether the goal category spans the
 * whole input, and the tree for that edge. On failure it reports how far parsing got and which
 * terminals were expected there. The static getNiceError builds the error text by walking up the
 * token chain through parent token streams, mapping the error range at each level and recording
 * every range in the trace handed to ChartParsingException.
 */
using System;
using com.belrabex.tokens;
using com.belrabex.std;
namespace com.belrabex.chartparsing
{
	
	/// <summary> After doing a parsing on an input string the parser answers with a
	/// ParserResult element which encapsulates all the responses of the parser.
	/// 
	/// </summary>
	public class ParserResult
	{
		private string goalCategory;
		private Chart chart;
		private Grammar grammar;
		private Edge resultEdge;
		private ChartTree ct;
		private int goal;
		private Tokens tokens;
		
		public ParserResult(Chart chart, Grammar grammar, String goalCategory, Tokens tokens)
		{
			this.goalCategory = goalCategory;
			this.chart = chart;
			this.grammar = grammar;
			this.tokens = tokens;
			// The goal name is resolved once here. resultEdge is the goal-category edge from
			// vertex 0 to the last vertex, and parserFinished treats a null one as a failed parse.
			this.goal = grammar.getCategoryByName(goalCategory);
			ct = new ChartTree(grammar, goal, chart);
			resultEdge = chart.findEdgeWithCategory(0, chart.getNVertices() - 1, goal);
		}
		
		public ChartNode getTree()
		{
			return ct.getTree(resultEdge);
		}
		
		public Boolean parserFinished()
		{
			return resultEdge != null && chart.getLastError() == null;
		}
		
		/// <summary>
		/// On success the last vertex is returned. Otherwise vertices v are scanned downward, and
		/// the first one for which getUncomplete(j, v) is non-empty for some j from 0 to v is
		/// returned. With vertices 0..4 and only (1,3) holding uncomplete edges, the answer is 3;
		/// if nothing is found the result is 0.
		/// </summary>
		public int getFurtherToken()
		{
			int furthestToken, res;
			EdgeArray edges = null;
			res = chart.getNVertices() - 1;
			
			if (parserFinished())
				return res;
			
			furthestToken = res;
			for (; furthestToken > 0; furthestToken--)
			{
				edges = chart.getUncompleteWithGap(furthestToken);
				for (int j = 0; j <= furthestToken; j++)
				{
					edges = chart.getUncomplete(j, furthestToken);
					if (edges != null && edges.n > 0)
					{
						return furthestToken;
					}
				}
			}
			return furthestToken;
		}
		
		/// <summary>
		/// Returns null on success. Otherwise it takes the symbol after the dot of each uncomplete
		/// edge reported by getUncompleteWithGap at the furthest vertex. Terminal ids become
		/// indexes by subtracting Grammar.FIRST_TERMINAL_ID and are quoted, with single quotes for
		/// string values and double quotes for others.
		/// </summary>
		public string[] getExpected()
		{
			int furthestToken, i;
			EdgeArray uncompletedEdges = null;
			if (parserFinished())
				return null;
			
			Array<string> expectedTerminals = chart.getExpectedTerminals();
			expectedTerminals = new VectorSet<string>();

			Edge e;
			Rule rule;
			int elem;
			Terminal t;
			
			furthestToken = this.getFurtherToken();
			uncompletedEdges = chart.getUncompleteWithGap(furthestToken);
			if (uncompletedEdges != null)
			{
				for (i = 0; i < uncompletedEdges.n; i++)
				{
					e = uncompletedEdges.array[i];
					rule = grammar.rules[e.rule];
					elem = rule.rhs[e.dot];
					if (elem >= Grammar.FIRST_TERMINAL_ID)
					{
						t = grammar.terminal[elem - Grammar.FIRST_TERMINAL_ID];
						if (t.value is String)
							expectedTerminals.push("'" + t + "'");
						else
							expectedTerminals.push("\"" + t + "\"");
					}
				}
			}
			string[] ret = new string[expectedTerminals.Length];
			expectedTerminals.copyInto(ret);
			return ret;
		}

		/// <summary>
		/// Points at the single token after the furthest vertex v, the range (v, v+1), and lists
		/// the expected terminals. Without tokens only a generic message is possible.
		/// </summary>
		private string getNiceError(Array<object> trace)
		{
			if (this.tokens != null)
			{
				int furthestToken = this.getFurtherToken();
				long lini = furthestToken;
				long lend = furthestToken + 1;
				String [] expected = this.getExpected();
				
				return getNiceError(trace, this.tokens, lini, lend, null, expected);
			}
			return "Syntax error.";
		}
		
		/// <summary>
		/// The first level, the given tokens, states what was expected and what was found, then
		/// locates it. A stream without a parent uses toStringPosition or says the input ended. A
		/// nested stream is printed whole, with &gt;&gt;&gt;&gt;&gt;&gt;&gt;&gt; before token a and
		/// &lt;&lt;&lt;&lt;&lt;&lt;&lt;&lt; before token b: tokens x + + with a = 2, b = 3 give "x
		/// + &gt;&gt;&gt;&gt;&gt;&gt;&gt;&gt; +", since b equals the length. Each parent level adds
		/// an "Error at" line after its range is mapped.
		/// </summary>
		public static String getNiceError(Array<object> trace, Tokens tokens, long a, long b, String errorMessage, String[] expected)
		{
			Tokens t = tokens;
			Boolean isFirst;
			StringBuf sb = new StringBuf();
			
			isFirst = true;
			
			while (t != null)
			{
				Tokens p = t.getParent();
				if (sb.Length > 0)
					sb.add("\n");
				int ia, ta;
				String s;
				Object o;
				
				if (isFirst)
				{
					isFirst = false;
					ia = (int) a;
					// The starting range is recorded first, so trace lists ranges from the given
					// stream outward.
					trace.push(new long[]{a, b});
					if (errorMessage != null)
					{
						sb.add(errorMessage);
					}
					s = null;
					
					// A position equal to the vector length means the end of input, where no found
					// symbol is named.
					if (ia != t.getVector().Length)
					{
						o = t.getVector().get(ia);
						if (o is String)
							s = "'" + o + "'";
						else
							s = "\"" + o + "\"";
					}

					if (expected != null)
					{
						sb.add("Expected any of ");
						for (int i = 0; i < expected.Length; i++)
						{
							if (i > 0)
								sb.add(", ");
							sb.add(expected[i]);
						}
						if (s != null)
						{
							sb.add(" but found symbol " + s);
						} 
					}
					else
					{
						if (s != null)
							sb.add("Unexpected symbol " + s);

					}

					sb.add(".");

					if (p == null)
					{
						if (ia == t.getVector().Length)
						{
							sb.add(" By the end of input.");
						}
						else
						{
							sb.add(" At " + t.toStringPosition(a, b));
						}
					}
					else
					{
						ta = t.getVector().Length;
						sb.add(" At string: ");
						for (int i = 0; i < ta; i++)
						{
							if (i > 0)
								sb.add(" ");
							if (i == a)
								sb.add(">>>>>>>> ");
							if (i == b)
								sb.add("<<<<<<<< ");
							sb.add(t.getVector().get(i));
						}
					}
				}
				else
				{
					sb.add("Error at ");
					if (a == t.getVector().Length)
					{
						sb.add("end of input.");
					}
					else
					{
						sb.add(t.toStringPosition(a, b));
					}
				}
				
				long[] pos;
				
				// Maps the range into the parent stream's coordinates; when no mapping is
				// returned, the current a and b carry on to the next level.
				pos = t.getParentPositions(a, b);
				
				if (pos != null)
				{
					a = pos[0]; 
					b = pos[1];
					trace.push(new long[]{a, b});
				}
				t = p;
			}
			return sb.ToString();
		}
		
		/// <summary>
		/// Maps (v, v+1) for the furthest vertex v through each stream in the chain, ending with
		/// the range in the outermost input.
		/// </summary>
		public long[] getTopPositions()
		{
			Tokens t = this.tokens;
			int furthestToken = this.getFurtherToken();
			long[] ret = new long[]{furthestToken, furthestToken + 1};
			while (t != null)
			{
				ret = t.getParentPositions(ret[0], ret[1]);
				t = t.getParent();
			}
			return ret;
		}
		
		public Transformer getTransformer()
		{
			return new Transformer(tokens, grammar, getTree());
		}
		
		/// <summary>
		/// An error recorded by the chart keeps its own message and top positions and lists no
		/// expected terminals. Otherwise the message is built from the furthest vertex.
		/// </summary>
		public ChartParsingException getException()
		{
			Array<object> trace = new Array<object>();
			ChartParsingException cpe = chart.getLastError();
			

			if (cpe != null)
			{
				long[] width = cpe.getTopPositions();
				string nerr = getNiceError(trace, this.tokens, width[0], width[1], cpe.Message, null);
				
				return new ChartParsingException(nerr, trace);
			}
			else
			{
				return new ChartParsingException(this.getNiceError(trace), trace);
			}
		}
		
		public String ToString(ChartNode cn)
		{
			return ChartTree.toString2(cn, this.tokens);
		}
		
		public String toString2(ChartNode cn)
		{
			return ct.toString3(cn, this.tokens, 0);
		}

		public Edge getResultEdge()
		{
			return this.resultEdge;
		}
	}
}
