/*
 * Turns an XML fragment into a flat token vector with System.Xml's XmlReader: elements become
 * XMLToken markers, attribute names, "=" and values become plain strings between quote tokens, and
 * text becomes plain strings, split into single characters when splitChars is set. A PositionsMap
 * records, for each token index range, the packed source positions between the previous and
 * current reader position, so getParentPositions can map token ranges back to the text.
 */
namespace com.belrabex.tokens.system
{
	using System;
	using com.belrabex.std;
	using System.Xml;
	using System.IO;
    
	public class SAXTokenizer : Tokens
	{
        private Array<object> vector;
		private PositionsMap pm;
		private bool splitChars;
		/// <summary>
		/// Reader position and vector length after the previous token; they open the next map entry
		/// and start at 0.
		/// </summary>
		private int lastLine;
		private int lastColumn;
        private int lastToken;

        public SAXTokenizer(string source, string sourceName) : this(source, sourceName, false)
        {
        }

		public SAXTokenizer(string source, string sourceName, bool split)
		{
            TextReader input = new StringReader(source);
			setSplitChars(split);
            computeTokens(input);
        }

        private void computeTokens(TextReader input)
        {
            XmlReaderSettings readerSettings = new XmlReaderSettings();
            // Fragment accepts several top-level elements or loose text, a null XmlResolver keeps
            // external resources from being fetched, and with character checking off, characters
            // outside the XML range pass through.
            readerSettings.CheckCharacters = false;
            readerSettings.ConformanceLevel = ConformanceLevel.Fragment;
            readerSettings.CloseInput = true;
            readerSettings.IgnoreComments = true;
            readerSettings.IgnoreWhitespace = true;
            readerSettings.XmlResolver = null;
            XmlReader reader = XmlReader.Create(input, readerSettings);
            System.Object li = reader is IXmlLineInfo ? (IXmlLineInfo)reader : null;
            vector = new Array<object>();
            pm = new PositionsMap();

            while (reader.Read())
            {
                switch (reader.NodeType)
                {
                    case XmlNodeType.Element:
                        if (reader.HasAttributes)
                        {
                            // <a x="1"> gives BEGIN_TAG_ELEMENT a, "x", "=", quote, "1", quote,
                            // then END_TAG_ELEMENT ">"; an empty value adds no value token.
                            addToken(reader.Name, XMLToken.BEGIN_TAG_ELEMENT, (IXmlLineInfo)li);
                            while (reader.MoveToNextAttribute())
                            {
                                addToken(reader.Name, XMLToken.TEXT, (IXmlLineInfo)li); //attrs --> <attr name="value">
                                addToken("=", XMLToken.TEXT, (IXmlLineInfo)li);
                                addToken("\"", XMLToken.OPEN_QUOTE, (IXmlLineInfo)li);
                                if (reader.Value != null && reader.Value.Length > 0)
                                {
                                    addToken(reader.Value, XMLToken.TEXT, (IXmlLineInfo)li);
                                }
                                addToken("\"", XMLToken.CLOSE_QUOTE, (IXmlLineInfo)li);
                            }
                            addToken(">", XMLToken.END_TAG_ELEMENT, (IXmlLineInfo)li);
                            // Back on the element, IsEmptyElement and Name below refer to it
                            // rather than to the last attribute.
                            reader.MoveToElement();
                        }
                        else
                        {
                            addToken(reader.Name, XMLToken.BEGIN_ELEMENT, (IXmlLineInfo)li);
                        }
                        // The reader reports no EndElement for <b/>, so the closing token is added
                        // here.
                        if (reader.IsEmptyElement)
                        {
                            addToken(reader.Name, XMLToken.END_ELEMENT, (IXmlLineInfo)li);
                        }
                        break;

                    case XmlNodeType.EndElement:
                        addToken(reader.Name, XMLToken.END_ELEMENT, (IXmlLineInfo)li);
                        break;

                    case XmlNodeType.Text:
                        if (reader.Value.Length > 0)
                        {
                            if (isSplitChars())
                            {
                                String text = reader.Value;
                                for (int i = 0; i < text.Length; i++)
                                {
                                    // Every character gets its own token and map entry; entries
                                    // after the first span no source text, because the reader
                                    // position does not move.
                                    addToken(text[i] + "", XMLToken.TEXT, (IXmlLineInfo)li);
                                }
                            }
                            else
                            {
                                addToken(reader.Value, XMLToken.TEXT, (IXmlLineInfo)li);
                            }
                        }
                        break;

                    case XmlNodeType.Attribute:
                        break;
                }
            }
        }

        private void addToken(String name, int type, IXmlLineInfo li)
        {
            if (type == XMLToken.TEXT)
            {
                vector.push(name);
            }
            else
            {
                XMLToken token = new XMLToken(name, type);
                vector.push(token);
            }
            // Maps tokens [lastToken, length] to [previous position, current reader position],
            // e.g. the first token maps [0, 1] to [0, packed reader position].
            pm.add(lastToken, vector.length, getLong(lastLine, lastColumn), getLong(li.LineNumber, li.LinePosition));
            lastToken = vector.length;
            lastLine = li.LineNumber;
            lastColumn = li.LinePosition;
        }

        private long getLong(int line, int col)
        {
            return (((long)line) << 32) + col;
        }

        public Tokens getParent()
        {
            return null;
        }

        public Array<object> getVector()
        {
            return vector;
        }

        public long[] getParentPositions(long begin, long end)
        {
            return pm.getOutter(begin, end);
        }

        public string toStringPosition(long begin, long end)
        {
            return ""; 
        }

        public void setSplitChars(bool split)
        {
            splitChars = split;
        }
        public bool isSplitChars()
        {
            return splitChars;
        }

	}
}
