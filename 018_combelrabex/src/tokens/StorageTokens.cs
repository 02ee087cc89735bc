namespace com.belrabex.tokens
{
	using com.belrabex.std;
	using com.belrabex.system;
	
	public class StorageTokens:GrammarTokens
	{
		private Storage storage;
		
		public StorageTokens(Storage st)
		{
			this.storage = st;
			System.String str = st.read();
			parse(str);
		}
		
		public override bool onParse()
		{
			// "@import path" on its own line pulls in the tokens of a file beside this storage.
			// Any other "@word" is rewound and tokenized normally.
			if (isValid(c) && c == '@')
			{
				mark();
				nextChar();
                StringBuf sb = new StringBuf();
				if (isValid(c) && Std.isIdentifierStart(c))
				{
					sb.addChar(c);
					nextChar();
					while (isValid(c) && Std.isIdentifierPart(c))
					{
						sb.addChar(c);
						nextChar();
					}
				}
				System.String command = sb.ToString();
				if (command.Equals("import"))
				{
					sb = new StringBuf();
					while (isValid(c) && c != '\n' && c != '\r')
					{
						sb.addChar(c);
						nextChar();
					}
					string str = sb.ToString().Trim();
					// The imported path is taken relative to this storage's parent directory.
					Storage st2 = Storage.newStorageWithParent(this.storage.getParent(), str);
					StorageTokens iparser = new StorageTokens(st2);
					
					Array<object> v = iparser.getVector();
					
					for (int i = 0; i < v.Length; i++)
					{
						// Imported tokens are placed using positions looked up in this tokenizer's
						// own map. No cycle check is done, so a file that imports itself recurses
						// without end.
						long[] positions = this.getParentPositions(i, i + 1);
						this.pushToken(positions[0], positions[1], (string) v.get(i));
					}
					return true;
				}
				else
				{
					reset();
					return false;
				}
			}
			else
				return base.onParse();
		}
	}
}
