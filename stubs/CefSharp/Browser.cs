// Stand-in for CefSharp's Cef cookie manager and the WinForms ChromiumWebBrowser: a page load is an HTTP GET
// (redirects followed by hand, so every hop's Set-Cookie is kept), and the load events are raised as the real browser raises them.
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading;
using System.Windows.Forms;

namespace CefSharp
{
    public interface ICookieManager
    {
        bool VisitUrlCookies(string url, bool includeHttpOnly, ICookieVisitor visitor);
    }

    public static class Cef
    {
        internal static readonly CookieContainer Cookies = new CookieContainer();
        private static readonly CookieManager Manager = new CookieManager();

        public static ICookieManager GetGlobalCookieManager(ICompletionCallback callback = null) => Manager;

        private sealed class CookieManager : ICookieManager
        {
            public bool VisitUrlCookies(string url, bool includeHttpOnly, ICookieVisitor visitor)
            {
                var found = Cookies.GetCookies(new Uri(url)).Cast<System.Net.Cookie>().Where(c => includeHttpOnly || !c.HttpOnly).ToList();
                for (int i = 0; i < found.Count; i++)
                {
                    var c = found[i];
                    bool delete = false;
                    var cookie = new Cookie { Name = c.Name, Value = c.Value, Domain = c.Domain, Path = c.Path, Secure = c.Secure, HttpOnly = c.HttpOnly, Expires = c.Expires == DateTime.MinValue ? (DateTime?)null : c.Expires };
                    if (!visitor.Visit(cookie, i, found.Count, ref delete)) break;
                }
                visitor.Dispose();
                return true;
            }
        }
    }
}

namespace CefSharp.WinForms
{
    public class ChromiumWebBrowser : Control, IWebBrowser
    {
        private sealed class MainFrame : IFrame
        {
            public MainFrame(string url) { Url = url; }
            public bool IsMain => true;
            public string Url { get; }
        }

        private string _pending;

        public ChromiumWebBrowser(string address) { _pending = address; Address = address; }

        public string Address { get; private set; }
        public IContextMenuHandler MenuHandler { get; set; }
        public IRequestHandler RequestHandler { get; set; }

        public event EventHandler<FrameLoadStartEventArgs> FrameLoadStart;
        public event EventHandler<FrameLoadEndEventArgs> FrameLoadEnd;
        public event EventHandler<LoadErrorEventArgs> LoadError;

        // As in the real control, the first address loads once the control's window exists.
        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            if (_pending != null) { var url = _pending; _pending = null; Load(url); }
        }

        public void Load(string url)
        {
            if (!IsHandleCreated) { _pending = url; return; }
            new Thread(() => Navigate(url)) { IsBackground = true }.Start();
        }

        private void Navigate(string url)
        {
            FrameLoadStart?.Invoke(this, new FrameLoadStartEventArgs(new MainFrame(url), url));
            try
            {
                for (int hop = 0; hop < 10; hop++)
                {
                    var request = (HttpWebRequest)WebRequest.Create(url);
                    request.AllowAutoRedirect = false;
                    request.CookieContainer = Cef.Cookies;
                    request.Proxy = null;
                    HttpWebResponse response;
                    try { response = (HttpWebResponse)request.GetResponse(); }
                    catch (WebException ex) when (ex.Response != null) { response = (HttpWebResponse)ex.Response; }
                    using (response)
                    {
                        int status = (int)response.StatusCode;
                        string location = response.Headers["Location"];
                        if (status >= 300 && status < 400 && location != null)
                        {
                            url = new Uri(new Uri(url), location).ToString();
                            continue;
                        }
                        using (var reader = new StreamReader(response.GetResponseStream())) reader.ReadToEnd();
                        Address = url;
                        FrameLoadEnd?.Invoke(this, new FrameLoadEndEventArgs(new MainFrame(url), url, status));
                        return;
                    }
                }
                throw new WebException("Too many redirects");
            }
            catch (Exception ex)
            {
                LoadError?.Invoke(this, new LoadErrorEventArgs(new MainFrame(url), CefErrorCode.ConnectionRefused, ex.Message, url));
            }
        }
    }
}
