using com.belrabex.editor.toolbar;

namespace com.belrabex.editor
{
	/**
	 * An editor action
	 */
	public class Action
	{

		/**
		 * Command to execute
		 */
		public string command;

		/**
		 * Action related parameter
		 */
		public string content;

		/**
		 * Caret offset
		 */
		public int caretOffset;

		/**
		 * Description
		 */
		public string description;

		/**
		 * Icon
		 */
		public Image icon;

		/**
		 * Id
		 */
		public string id;

		/**
		 * Whether starts with a //m: or not
		 */
		public bool isMathML;

		/// <summary>
		/// Defaults: caret offset 1, content treated as MathML.
		/// </summary>
		public Action (string id, string command)
		{
			//definitions
			caretOffset = 1;
			this.command = command;
			content = null;
			description = null;
			icon = null;
			this.id = id;
			isMathML = true;
		}
	}
}
