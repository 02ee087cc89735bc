namespace com.belrabex.tokens
{
	using com.belrabex.std;
	using com.belrabex.system;
	
	public class StorageTokens:GrammarTokens
	{
		private Storage storage;
		private StorageTokens importer;
		private System.String folder;
		private System.String text;
		
		public StorageTokens(Storage st):this(st, null, "")
		{
		}
		
		// folder is the file's folder relative to the first storage's folder. A file with the same
		// folder and text as one importing it would import itself again without end, so it is left
		// without tokens.
		private StorageTokens(Storage st, StorageTokens importer, System.String folder)
		{
			this.storage = st;
			this.importer = importer;
			this.folder = folder;
			this.text = st.read();
			for (StorageTokens t = importer; t != null; t = t.importer)
				if (t.folder == folder && t.text == text)
					return;
			parse(text);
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
					StorageTokens iparser = new StorageTokens(st2, this, importFolder(str));
					
					Array<object> v = iparser.getVector();
					
					for (int i = 0; i < v.Length; i++)
					{
						// Imported tokens are placed using positions looked up in this tokenizer's
						// own map. An import that would repeat a file already being read adds nothing.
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
		
		/// <summary>Folder of the file imported by path, relative to the first storage's folder,
		/// with "." and ".." steps resolved.</summary>
		private System.String importFolder(System.String path)
		{
			System.Collections.Generic.List<string> parts = new System.Collections.Generic.List<string>(folder.Split(new char[] {'/'}, System.StringSplitOptions.RemoveEmptyEntries));
			string[] steps = path.Split('/', '\\');
			for (int k = 0; k < steps.Length - 1; k++)
			{
				if (steps[k] == ".." && parts.Count > 0 && parts[parts.Count - 1] != "..")
					parts.RemoveAt(parts.Count - 1);
				else if (steps[k] != "" && steps[k] != ".")
					parts.Add(steps[k]);
			}
			return System.String.Join("/", parts.ToArray());
		}
	}
}
