// Serves a script kept as an embedded resource (for example "editor.js") to the web page's clients.
using System;

namespace com.belrabex.servlet {

	public class ScriptDispatcher: DispatcherInterface {
		private static int counter = 0;
		private static long firstRequestTimestamp = DateTime.Now.Ticks;
		private string scriptName;

		public ScriptDispatcher (string scriptName) {
			this.scriptName = scriptName;
		}

		public void countUsage() {
			counter++;
		}

		public long getFirstRequestTimestamp() {
			return firstRequestTimestamp;
		}

		public int getUsageCounter() {
			return counter;
		}

		/// <summary>
		/// The URL of the service page, without the path after the page name.
		/// </summary>
		public static string getContextURL(System.Web.HttpRequest request) {
			string url = request.Url.GetLeftPart(UriPartial.Path);
			return url.Substring(0, url.Length - request.PathInfo.Length);
		}

		public virtual void processRequest(System.Web.HttpRequest request, System.Web.HttpResponse response) {
			string script = new com.belrabex.system.ResourceLoader().loadResource(scriptName);
			if (script == null) {
				response.StatusCode = 404;
				response.Write("Script " + scriptName + " not found.");
				return;
			}
			response.ContentType = "text/javascript";
			response.Write(script);
		}
	}

	public class EditorScriptDispatcher: ScriptDispatcher {
		public EditorScriptDispatcher () : base("editor.js") {
		}
	}
}
