/*
 * Holds one XML markup token as a name and a kind code; ToString rebuilds its markup text and
 * Equals compares both fields.
 */
namespace com.belrabex.tokens
{
	
	public class XMLToken
	{
		public const int BEGIN_ELEMENT = 0;
		public const int END_ELEMENT = 1;
		public const int TEXT = 2;
		public const int EQUAL_SIGN = 3;
		/// <summary>
		/// QUOTE, OPEN_QUOTE and CLOSE_QUOTE share the value 8, so Equals and ToString treat all
		/// three alike.
		/// </summary>
		public const int QUOTE = 8;
		public const int OPEN_QUOTE = 8;
		public const int CLOSE_QUOTE = 8;
		public const int BEGIN_TAG_ELEMENT = 6;
		public const int END_TAG_ELEMENT = 7;
		
		public XMLToken(System.String name, int type)
		{
			this.name = name;
			this.type = type;
		}
		
        public override System.String ToString()
        {
            // The trailing space leaves "<name " open for attribute tokens; every other kind
            // prints the bare name.
            if (type == BEGIN_ELEMENT)
                return "<" + name + ">";
            else if (type == END_ELEMENT)
                return "</" + name + ">";
            else if (type == BEGIN_TAG_ELEMENT)
                return "<" + name + " ";
            else
                return name;
        }

        public override bool Equals(System.Object obj)
        {
            if (obj is XMLToken)
            {
                XMLToken token = (XMLToken)obj;
                return name.Equals(token.name) && type == token.type;
            }
            else
                return false;
        }
	
		public System.String name;
		public int type;
	}
}
