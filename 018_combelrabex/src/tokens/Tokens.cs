/*
 * Exposes a token vector, a parent Tokens, and lookups over a position range.
 */
using com.belrabex.std;

namespace com.belrabex.tokens
{
    public interface Tokens {

		Array<object> getVector();
		
		Tokens getParent();
		
		long[] getParentPositions(long a, long b);

		string toStringPosition(long a, long b);	
	}

}
