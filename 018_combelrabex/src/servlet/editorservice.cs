/*
 * Routes each request by its PathInfo to a dispatcher object, one for each service path covering
 * rendering, format conversion, status and scripts, and hands that dispatcher the request and
 * response. A path that matches none of them gets a short HTML page saying the services are
 * running.
 */
using com.belrabex.std;
using System;
using System.Web;

namespace com.belrabex.servlet
{
    public class editorservice : System.Web.UI.Page
    {
        protected void Page_Load(object sender, System.EventArgs e)
        {
            // A new dispatcher is created on every page load, so nothing is kept from one request
            // to the next.
            com.belrabex.servlet.DispatcherInterface d = null;
            // Matching uses exact, case-sensitive string equality, so "/Render" or "/render/"
            // falls through to the fallback page.
            if (Request.PathInfo == "/render") d = new com.belrabex.servlet.RenderDispatcher();
            else if (Request.PathInfo == "/render.png") d = new com.belrabex.servlet.PngRenderDispatcher();
            else if (Request.PathInfo == "/render.swf") d = new com.belrabex.servlet.SwfRenderDispatcher();
            else if (Request.PathInfo == "/latex2mathml") d = new com.belrabex.servlet.LatexToMathMLDispatcher();
            else if (Request.PathInfo == "/mathml2latex") d = new com.belrabex.servlet.MathMLToLatexDispatcher();
            else if (Request.PathInfo == "/mathml2internal") d = new com.belrabex.servlet.MathMLToInternalDispatcher();
            else if (Request.PathInfo == "/mathml2accessible") d = new com.belrabex.servlet.MathMLToAccessibleDispatcher();
            else if (Request.PathInfo == "/accessible2mathml") d = new com.belrabex.servlet.AccessibleToMathMLDispatcher();
            else if (Request.PathInfo == "/status") d = new com.belrabex.servlet.StatusDispatcher();
            else if (Request.PathInfo == "/editor") d = new EditorScriptDispatcher();
            else if (Request.PathInfo == "/viewer") d = new ViewerScriptDispatcher();

            // Reached for an empty or unrecognised PathInfo.
            if (d == null)
            {
                Response.ContentType = "text/html";
                Response.Write("<html><head><title>BELRABEX editor - server components</title></head>");
                Response.Write("<body><b>BELRABEX editor services</b> are running.</body>");
                Response.Write("</html>");
            }
            else d.processRequest(Request, Response);
        }
    }
}
