// Dispatchers of the conversion services, built like MathMLToLatexDispatcher.
using System;
using com.belrabex.editor.services;

namespace com.belrabex.servlet {

	internal class LatexToMathMLDispatcher: DispatcherInterface {
		private static int counter = 0;
		private static long firstRequestTimestamp = DateTime.Now.Ticks;

		public void countUsage() { counter++; }
		public long getFirstRequestTimestamp() { return firstRequestTimestamp; }
		public int getUsageCounter() { return counter; }

		public void processRequest(System.Web.HttpRequest request, System.Web.HttpResponse response) {
			countUsage ();
			string latex = request["latex"];
			if (latex == null) {
				throw new System.Exception ("Mandatory parameter \"latex\" missing.");
			}
			bool saveLatex = request["saveLatex"] != null;
			string mathml = PublicServices.getInstance().latex2mathml(latex, saveLatex, null);
			response.ContentType = "text/plain";
			response.Write (mathml);
		}
	}

	internal class MathMLToInternalDispatcher: DispatcherInterface {
		private static int counter = 0;
		private static long firstRequestTimestamp = DateTime.Now.Ticks;

		public void countUsage() { counter++; }
		public long getFirstRequestTimestamp() { return firstRequestTimestamp; }
		public int getUsageCounter() { return counter; }

		public void processRequest(System.Web.HttpRequest request, System.Web.HttpResponse response) {
			countUsage ();
			string mathml = request["mml"];
			if (mathml == null) {
				throw new System.Exception ("Mandatory parameter \"mml\" missing.");
			}
			response.ContentType = "text/plain";
			response.Write (new com.belrabex.editor.formula.services.MathMLToInternalService().toInternal(mathml));
		}
	}

	internal class MathMLToAccessibleDispatcher: DispatcherInterface {
		private static int counter = 0;
		private static long firstRequestTimestamp = DateTime.Now.Ticks;

		public void countUsage() { counter++; }
		public long getFirstRequestTimestamp() { return firstRequestTimestamp; }
		public int getUsageCounter() { return counter; }

		public void processRequest(System.Web.HttpRequest request, System.Web.HttpResponse response) {
			countUsage ();
			string mathml = request["mml"];
			if (mathml == null) {
				throw new System.Exception ("Mandatory parameter \"mml\" missing.");
			}
			string text = PublicServices.getInstance().mathml2accessible(mathml, request["lang"] ?? "en", null);
			response.ContentType = "text/plain";
			response.Write (text);
		}
	}

	internal class AccessibleToMathMLDispatcher: DispatcherInterface {
		private static int counter = 0;
		private static long firstRequestTimestamp = DateTime.Now.Ticks;

		public void countUsage() { counter++; }
		public long getFirstRequestTimestamp() { return firstRequestTimestamp; }
		public int getUsageCounter() { return counter; }

		public void processRequest(System.Web.HttpRequest request, System.Web.HttpResponse response) {
			countUsage ();
			string text = request["accessible"];
			if (text == null) {
				throw new System.Exception ("Mandatory parameter \"accessible\" missing.");
			}
			string mathml = PublicServices.getInstance().accessible2mathml(text, request["lang"] ?? "en", null);
			response.ContentType = "text/plain";
			response.Write (mathml);
		}
	}
}
