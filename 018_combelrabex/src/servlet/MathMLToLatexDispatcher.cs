/*
 * HTTP request dispatchers for formula services, each counting its own requests in a static
 * counter next to a static timestamp and doing its work in processRequest. The MathML-to-LaTeX and
 * PNG dispatchers read request parameters and write the result of a PublicServices call.
 * RenderDispatcher picks the PNG or SWF dispatcher by the format parameter, and the SWF one
 * answers 501. StatusDispatcher maps the service parameter to a dispatcher and prints that
 * dispatcher's counter and timestamp as HTML. Because counters and timestamps are static, a fresh
 * instance made for a status query reports the same numbers as the instances that served requests.
 */
using System;
using System.Collections.Generic;
using com.belrabex.editor.services;

namespace com.belrabex.servlet {
////////////
// Package: com.belrabex.servlet.MathMLToLatexDispatcher
////////////
	internal class MathMLToLatexDispatcher: DispatcherInterface {
		/// <summary>
		/// Static, so every instance of this class adds to and reports the same count.
		/// </summary>
		private static int counter = 0;
		/// <summary>
		/// Set when the class's static fields are initialized on first use of the type, not by a
		/// particular request; holds DateTime ticks, which are 100-nanosecond units.
		/// </summary>
		private static long firstRequestTimestamp = DateTime.Now.Ticks;
		
		public MathMLToLatexDispatcher () {
			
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

		public void processRequest(System.Web.HttpRequest request, System.Web.HttpResponse response) {
			// Counted before the parameter check, so a request that throws for a missing mml still
			// raises the counter.
			countUsage ();
			string mathml = request["mml"];
			if (mathml == null) {
				throw new System.Exception ("Mandatory parameter \"mml\" missing.");
			}
			// Presence alone turns this on: saveMathML=false or an empty value still gives true.
			bool saveMathML = request["saveMathML"] != null;
			string latex = PublicServices.getInstance().mathml2latex(mathml, saveMathML, null);

			response.ContentType = "text/plain";
			response.Write (latex);
		}
	}
}






////////////
// Package: com.belrabex.servlet.PngRenderDispatcher
////////////



namespace com.belrabex.servlet {

	internal class PngRenderDispatcher: DispatcherInterface {
		private static int counter = 0;
		private static long firstRequestTimestamp = DateTime.Now.Ticks;
		
		public PngRenderDispatcher () {
			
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
		/// Copies every named parameter except mml and latex into properties under a lower-cased
		/// key, skipping entries whose key is null (a value sent with no name). The comparison with
		/// mml and latex is exact, so a key such as MML is copied.
		/// </summary>
		private void parseParams(System.Collections.Specialized.NameValueCollection collection, Dictionary<string, string> properties) {
			foreach (string key in collection.Keys) {
				if (key != null) {
					if (key != "mml" && key != "latex") {
						properties [key.ToLower ()] = collection [key];
					}
				}
			}
		}

		public void processRequest(System.Web.HttpRequest request, System.Web.HttpResponse response) {
			countUsage ();
			// The matml parameter is read first and mml only when matml is absent; latex is read
			// separately, and both, possibly null, are passed to renderPng.
			string mathml = request["matml"];
			if (mathml == null) {
				mathml = request["mml"];
			}
			string latex = request["latex"];
			Dictionary<string, string> properties = new Dictionary<string, string>();
			// Query string first, then form, so a form value overwrites a query value whose key
			// lowers to the same name: ?Width=10 with form width=20 leaves properties["width"] as
			// "20".
			parseParams (request.QueryString, properties);
			parseParams (request.Form, properties);
			byte [] png = PublicServices.getInstance().renderPng(mathml, latex, properties, null);

			response.ContentType = "image/png";
            // The length comes from the byte array, so the header matches exactly the bytes
            // written next.
            response.AddHeader("Content-Length", png.Length.ToString());
            response.OutputStream.Write(png, 0, png.Length);
		}
	}
}



////////////
// Package: com.belrabex.servlet.RenderDispatcher
////////////

namespace com.belrabex.servlet {

	internal class RenderDispatcher: DispatcherInterface {
		private static int counter = 0;
		private static long firstRequestTimestamp = DateTime.Now.Ticks;
		
		/// <summary>
		/// Created lazily by the getters below and then reused for later render requests;
		/// StatusDispatcher builds its own instances, but the static counters keep the counts the
		/// same.
		/// </summary>
		private static PngRenderDispatcher pngDispatcher;
		private static SwfRenderDispatcher swfDispatcher;
		
		public RenderDispatcher () {
			
		}

		public void countUsage() {
			counter++;
		}

		public long getFirstRequestTimestamp() {
			return firstRequestTimestamp;
		}

		private static PngRenderDispatcher getPngDispatcher() {
			if (pngDispatcher == null) {
				pngDispatcher = new PngRenderDispatcher();
			}
			return pngDispatcher;
		}

		private static SwfRenderDispatcher getSwfDispatcher() {
			if (swfDispatcher == null) {
				swfDispatcher = new SwfRenderDispatcher();
			}
			return swfDispatcher;
		}

		public int getUsageCounter() {
			return counter;
		}

		public void processRequest(System.Web.HttpRequest request, System.Web.HttpResponse response) {
			// Counted here and again in the chosen dispatcher, so one render request raises both
			// this counter and the PNG or SWF one.
			countUsage ();
			// Only the exact value swf selects SWF; an absent, empty or other format goes to PNG.
			if (request["format"] == "swf") {
				RenderDispatcher.getSwfDispatcher().processRequest(request, response);
			} else {
				RenderDispatcher.getPngDispatcher().processRequest( request, response);
			}
		}
	}
}


////////////
// Package: com.belrabex.servlet.StatusDispatcher
////////////

namespace com.belrabex.servlet {

	public class StatusDispatcher: DispatcherInterface {
		private static int counter = 0;
		private static long firstRequestTimestamp = DateTime.Now.Ticks;
		
		public StatusDispatcher () {
			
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
		/// Reports statistics for the dispatcher named by service instead of running it; only this
		/// class's counter rises, and the named dispatcher's processRequest is never called.
		/// </summary>
		public void processRequest(System.Web.HttpRequest request, System.Web.HttpResponse response) {
			countUsage ();
			DispatcherInterface dispatcher = null;
			if (request["service"] == "render") {
				dispatcher = new RenderDispatcher();
			} else if (request["service"] == "render.png") {
				dispatcher = new PngRenderDispatcher();
			} else if (request["service"] == "render.swf") {
				dispatcher = new SwfRenderDispatcher();
			} else if (request["service"] == "latex2mathml") {
				dispatcher = new LatexToMathMLDispatcher();
			} else if (request["service"] == "mathml2latex") {
				dispatcher = new MathMLToLatexDispatcher();
			} else if (request["service"] == "mathml2internal") {
				dispatcher = new MathMLToInternalDispatcher();
			} else if (request["service"] == "mathml2accessible") {
				dispatcher = new MathMLToAccessibleDispatcher();
			} else if (request["service"] == "accessible2mathml") {
				dispatcher = new AccessibleToMathMLDispatcher();
			} else if (request["service"] == "status") {
				// Reports on this dispatcher itself, so the count shown already includes the
				// current request.
				dispatcher = this;
			} else if (request["service"] == "editor") {
				dispatcher = new EditorScriptDispatcher();
			} else if (request["service"] == "viewer") {
				dispatcher = new ViewerScriptDispatcher();
			}

			// Reached both when service is absent and when its value matches none of the branches
			// above.
			if (dispatcher == null) {
				throw new System.Exception ("Mandatory parameter \"service\" missing.");
			}
			
			response.ContentType = "text/html";
			response.Write ("<html><body>");
			// The Unix epoch in local time, used as the zero point for the millisecond figure
			// printed below.
			DateTime jsTimestamp = new DateTime (1970, 1, 1, 0, 0, 0, 0).ToLocalTime();
			// Rebuilds a DateTime from the stored ticks so it can be printed and measured against
			// the epoch.
			DateTime date = new DateTime(dispatcher.getFirstRequestTimestamp ());
			TimeSpan ellapsedTime = date.ToLocalTime () - jsTimestamp ;
				
			response.Write ("<p>Counter: " + dispatcher.getUsageCounter () + "</p>");
			// Prints the time in RFC 1123 form ("r") followed by the span from the epoch in
			// milliseconds, TotalSeconds * 1000 rounded.
			response.Write ("<p>Counter since: " + date.ToString ("r") + ", " + System.Math.Round (ellapsedTime.TotalSeconds * 1000) + "</p>");
            response.Write("<p>URL: " + ScriptDispatcher.getContextURL(request) + "</p>");
			response.Write ("</body></html>");

		}
	}
}






////////////
// Package: com.belrabex.servlet.SwfRenderDispatcher
////////////


namespace com.belrabex.servlet {
	
	internal class SwfRenderDispatcher: DispatcherInterface {
		private static int counter = 0;
		private static long firstRequestTimestamp = DateTime.Now.Ticks;
		
		public SwfRenderDispatcher () {
			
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

		public void processRequest(System.Web.HttpRequest request, System.Web.HttpResponse response) {
			countUsage ();
			// Answers 501 Not Implemented with a plain message and attempts no rendering.
			response.StatusCode = 501;
			response.Write("SWF render is not implemented yet as ASP.NET service.");
		}
	}
}



////////////
// Package: com.belrabex.servlet.ViewerScriptDispatcher
////////////

namespace com.belrabex.servlet {

	public class ViewerScriptDispatcher: ScriptDispatcher, DispatcherInterface {
		private static int counter = 0;
		private static long firstRequestTimestamp = DateTime.Now.Ticks;
		
		/// <summary>
		/// Passes the script name viewer.js to the ScriptDispatcher base, whose processRequest
		/// writes the response.
		/// </summary>
		public ViewerScriptDispatcher () : base("viewer.js"){
			
		}

		public void countUsage() {
			counter++;
		}

		public long getFirstRequestTimestamp() {
			return firstRequestTimestamp;
		}

		/// <summary>
		/// new hides the base getUsageCounter; since this class also lists DispatcherInterface,
		/// calls through that interface reach this version and this class's counter.
		/// </summary>
		new public int getUsageCounter() {
			return counter;
		}

		public override void processRequest(System.Web.HttpRequest request, System.Web.HttpResponse response) {
			countUsage ();
			base.processRequest(request, response);
		}
	}
}
