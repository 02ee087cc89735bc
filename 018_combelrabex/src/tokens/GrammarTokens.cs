/*
 * Makes each run of non-blank characters one token, using the cursor, character tests and push of
 * the PlainTokens base class.
 */
namespace com.belrabex.tokens
{
	using com.belrabex.std;
	
	public class GrammarTokens:PlainTokens
	{
		public GrammarTokens():base()
		{
		}
		
		public GrammarTokens(string str):base(str)
		{
            
		}
		
		public override bool onParse()
		{
            StringBuf b = new StringBuf();
            int i0 = i;
            while (isValid(c) && !isBlank(c))
            {
                b.addChar(c);
                nextChar();
            }
            // Returns false when no character was taken, so an empty token is never pushed.
            if (b.Length > 0)
            {
                push(i0, b.ToString());
                return true;
            }
            else
                return false;
		}
	}
}
