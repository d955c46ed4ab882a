// Stand-in for the WebView2 browser engine (Microsoft Edge WebView2, NuGet Microsoft.Web.WebView2),
// which does not run on this OS. It holds only the types and members that 002's ucWebBrowserWebView2
// calls. It renders nothing and runs no JavaScript: it loads file: pages and http: pages on this
// machine (loopback) itself, keeps the navigation state (source, title, history, cookies) and raises
// the events a browser raises, in a browser's order, on the thread that asked. ExecuteScriptAsync
// answers only the reads document.title and document.body.innerText and the calls window.open(url)
// and window.chrome.webview.postMessage(text); any other script gives "null".
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text.RegularExpressions;
using System.Threading.Tasks;

namespace Microsoft.Web.WebView2.Core
{
    /// <summary>
    /// Every navigation call goes through Go, which raises the events, fetches the page through
    /// Load and only then moves the history index, so Source and DocumentTitle change between
    /// NavigationStarting and NavigationCompleted, and ExecuteScriptAsync reads the last page kept.
    /// </summary>
    public class CoreWebView2Environment
    {
        /// <summary>
        /// Both folder arguments are ignored here; the real CreateAsync uses them to choose the
        /// browser runtime and the user data folder.
        /// </summary>
        public static Task<CoreWebView2Environment> CreateAsync(string browserExecutableFolder = null, string userDataFolder = null)
        {
            return Task.FromResult(new CoreWebView2Environment());
        }
    }

    /// <summary>
    /// Only IsWebMessageEnabled is read by this stub; the other settings are stored and change
    /// nothing, while in the real engine they switch browser features on or off.
    /// </summary>
    public class CoreWebView2Settings
    {
        public bool IsZoomControlEnabled { get; set; } = true;
        public bool AreDefaultContextMenusEnabled { get; set; } = true;
        public bool AreDevToolsEnabled { get; set; } = true;
        public bool AreDefaultScriptDialogsEnabled { get; set; } = true;
        public bool IsWebMessageEnabled { get; set; } = true;
        public bool IsStatusBarEnabled { get; set; } = true;
    }

    public enum CoreWebView2WebErrorStatus { Unknown, CannotConnect, OperationCanceled }
    public enum CoreWebView2WebResourceContext { All }
    public enum CoreWebView2ProcessFailedReason { Unexpected }

    public class CoreWebView2InitializationCompletedEventArgs : EventArgs { }
    public class CoreWebView2DOMContentLoadedEventArgs : EventArgs { }

    public class CoreWebView2NavigationStartingEventArgs : EventArgs
    {
        internal CoreWebView2NavigationStartingEventArgs(string uri) { Uri = uri; }
        public string Uri { get; }
        public bool Cancel { get; set; }
    }

    public class CoreWebView2NavigationCompletedEventArgs : EventArgs
    {
        internal CoreWebView2NavigationCompletedEventArgs(bool isSuccess, CoreWebView2WebErrorStatus status)
        {
            IsSuccess = isSuccess;
            WebErrorStatus = status;
        }
        public bool IsSuccess { get; }
        public CoreWebView2WebErrorStatus WebErrorStatus { get; }
    }

    /// <summary>Never raised: no browser process runs.</summary>
    public class CoreWebView2ProcessFailedEventArgs : EventArgs
    {
        public CoreWebView2ProcessFailedReason Reason { get; }
        public int ExitCode { get; }
        public string ProcessDescription { get; }
    }

    public class CoreWebView2NewWindowRequestedEventArgs : EventArgs
    {
        internal CoreWebView2NewWindowRequestedEventArgs(string uri) { Uri = uri; }
        public string Uri { get; }
        public bool Handled { get; set; }
    }

    public class CoreWebView2WebMessageReceivedEventArgs : EventArgs
    {
        private readonly string _message;
        internal CoreWebView2WebMessageReceivedEventArgs(string message) { _message = message; }
        public string TryGetWebMessageAsString() { return _message; }
    }

    public class CoreWebView2HttpRequestHeaders
    {
        internal readonly Dictionary<string, string> Items = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        public void SetHeader(string name, string value) { Items[name] = value; }
    }

    public class CoreWebView2WebResourceRequest
    {
        public CoreWebView2HttpRequestHeaders Headers { get; } = new CoreWebView2HttpRequestHeaders();
    }

    public class CoreWebView2WebResourceRequestedEventArgs : EventArgs
    {
        internal CoreWebView2WebResourceRequestedEventArgs(CoreWebView2WebResourceRequest request) { Request = request; }
        public CoreWebView2WebResourceRequest Request { get; }
    }

    public class CoreWebView2Cookie
    {
        internal readonly Cookie Cookie;
        internal CoreWebView2Cookie(Cookie cookie) { Cookie = cookie; }
        public string Name { get { return Cookie.Name; } }
    }

    public class CoreWebView2CookieManager
    {
        internal readonly List<CoreWebView2Cookie> Cookies = new List<CoreWebView2Cookie>();

        /// <summary>
        /// The address is ignored and every stored cookie is returned, whereas the real manager
        /// returns only the cookies that apply to that address.
        /// </summary>
        public Task<List<CoreWebView2Cookie>> GetCookiesAsync(string uri)
        {
            return Task.FromResult(Cookies.ToList());
        }
        public void DeleteCookie(CoreWebView2Cookie cookie) { Cookies.Remove(cookie); }
        public void DeleteAllCookies() { Cookies.Clear(); }

        internal CookieContainer ToContainer()
        {
            var container = new CookieContainer();
            foreach (var c in Cookies) container.Add(c.Cookie);
            return container;
        }
        internal void Keep(CookieCollection received)
        {
            foreach (Cookie cookie in received)
            {
                Cookies.RemoveAll(c => c.Name == cookie.Name && c.Cookie.Domain == cookie.Domain && c.Cookie.Path == cookie.Path);
                Cookies.Add(new CoreWebView2Cookie(cookie));
            }
        }
    }

    public class CoreWebView2
    {
        // One entry of the history: an address, or the text given to NavigateToString (shown as about:blank).
        private class Entry
        {
            public string Uri;
            public string Html;
        }

        private readonly List<Entry> _history = new List<Entry>();
        private readonly List<string> _filters = new List<string>();
        private int _index = -1;
        private int _navigationId;
        private string _html = "";

        public CoreWebView2Settings Settings { get; } = new CoreWebView2Settings();
        public CoreWebView2CookieManager CookieManager { get; } = new CoreWebView2CookieManager();
        public string Source { get { return _index < 0 ? "about:blank" : _history[_index].Uri; } }
        public string DocumentTitle { get; private set; } = "about:blank";
        public bool CanGoBack { get { return _index > 0; } }
        public bool CanGoForward { get { return _index < _history.Count - 1; } }

        public event EventHandler<CoreWebView2NavigationStartingEventArgs> NavigationStarting;
        public event EventHandler<CoreWebView2NavigationCompletedEventArgs> NavigationCompleted;
        public event EventHandler<CoreWebView2ProcessFailedEventArgs> ProcessFailed;
        public event EventHandler<CoreWebView2NewWindowRequestedEventArgs> NewWindowRequested;
        public event EventHandler<CoreWebView2WebResourceRequestedEventArgs> WebResourceRequested;
        public event EventHandler<CoreWebView2WebMessageReceivedEventArgs> WebMessageReceived;

        public void Navigate(string uri) { Go(new Entry { Uri = new Uri(uri).AbsoluteUri }, -1); }
        public void NavigateToString(string htmlContent) { Go(new Entry { Uri = "about:blank", Html = htmlContent }, -1); }
        public void GoBack() { if (CanGoBack) Go(_history[_index - 1], _index - 1); }
        public void GoForward() { if (CanGoForward) Go(_history[_index + 1], _index + 1); }
        public void Reload() { if (_index >= 0) Go(_history[_index], _index); }
        public void Stop() { _navigationId++; }

        /// <summary>Renders nothing, so there is no page to print.</summary>
        public void ShowPrintUI() { }

        /// <summary>Runs no JavaScript, so the script is not kept.</summary>
        public Task<string> AddScriptToExecuteOnDocumentCreatedAsync(string javaScript)
        {
            // Gives an empty string where the real method returns an id for the added script.
            return Task.FromResult("");
        }

        public void AddWebResourceRequestedFilter(string uri, CoreWebView2WebResourceContext resourceContext)
        {
            // The resource context is ignored and only the page's own load is ever matched, unlike
            // the real engine, which also raises WebResourceRequested for images, scripts and
            // other requests of the page.
            _filters.Add(uri);
        }

        public async Task<string> ExecuteScriptAsync(string javaScript)
        {
            await Task.Yield();
            string script = javaScript.Trim().TrimEnd(';').Trim();
            if (script == "document.title") return Json(DocumentTitle);
            if (script == "document.body.innerText") return Json(InnerText(_html));
            Match call = Regex.Match(script, @"^window\.(open|chrome\.webview\.postMessage)\(\s*(['""])(.*)\2\s*\)$", RegexOptions.Singleline);
            if (call.Success && call.Groups[1].Value == "open")
            {
                NewWindowRequested?.Invoke(this, new CoreWebView2NewWindowRequestedEventArgs(new Uri(new Uri(Source), call.Groups[3].Value).AbsoluteUri));
            }
            else if (call.Success && Settings.IsWebMessageEnabled)
            {
                WebMessageReceived?.Invoke(this, new CoreWebView2WebMessageReceivedEventArgs(call.Groups[3].Value));
            }
            return "null";
        }

        // A navigation: NavigationStarting (cancellable), WebResourceRequested for a filtered http request,
        // the load, then NavigationCompleted. A navigation started later, or Stop, cancels this one.
        private async void Go(Entry entry, int historyIndex)
        {
            int id = ++_navigationId;
            await Task.Yield();
            var starting = new CoreWebView2NavigationStartingEventArgs(entry.Uri);
            NavigationStarting?.Invoke(this, starting);
            if (starting.Cancel || id != _navigationId)
            {
                NavigationCompleted?.Invoke(this, new CoreWebView2NavigationCompletedEventArgs(false, CoreWebView2WebErrorStatus.OperationCanceled));
                return;
            }
            string html = entry.Html;
            CoreWebView2WebErrorStatus status = CoreWebView2WebErrorStatus.Unknown;
            try
            {
                if (html == null) html = await Load(new Uri(entry.Uri));
            }
            catch (Exception ex)
            {
                status = ex is WebException web && web.Response != null ? CoreWebView2WebErrorStatus.Unknown : CoreWebView2WebErrorStatus.CannotConnect;
            }
            if (id != _navigationId) status = CoreWebView2WebErrorStatus.OperationCanceled;
            if (html == null || id != _navigationId)
            {
                NavigationCompleted?.Invoke(this, new CoreWebView2NavigationCompletedEventArgs(false, status));
                return;
            }
            if (historyIndex < 0)
            {
                _history.RemoveRange(_index + 1, _history.Count - _index - 1);
                _history.Add(entry);
                historyIndex = _history.Count - 1;
            }
            _index = historyIndex;
            _html = html;
            string title = WebUtility.HtmlDecode(Regex.Match(html, "<title[^>]*>(.*?)</title>", RegexOptions.IgnoreCase | RegexOptions.Singleline).Groups[1].Value).Trim();
            DocumentTitle = title != "" ? title : entry.Uri;
            NavigationCompleted?.Invoke(this, new CoreWebView2NavigationCompletedEventArgs(true, status));
        }

        private async Task<string> Load(Uri uri)
        {
            if (uri.AbsoluteUri == "about:blank") return "";
            if (uri.IsFile) return await Task.Run(() => File.ReadAllText(uri.LocalPath));
            if ((uri.Scheme != "http" && uri.Scheme != "https") || !uri.IsLoopback)
            {
                throw new IOException("No network here: only file: pages and pages on this machine are loaded.");
            }
            var http = (HttpWebRequest)WebRequest.Create(uri);
            http.CookieContainer = CookieManager.ToContainer();
            var request = new CoreWebView2WebResourceRequest();
            if (_filters.Any(f => Regex.IsMatch(uri.AbsoluteUri, "^" + Regex.Escape(f).Replace("\\*", ".*").Replace("\\?", ".") + "$")))
            {
                WebResourceRequested?.Invoke(this, new CoreWebView2WebResourceRequestedEventArgs(request));
            }
            foreach (var header in request.Headers.Items) http.Headers[header.Key] = header.Value;
            using (var response = (HttpWebResponse)await http.GetResponseAsync())
            using (var reader = new StreamReader(response.GetResponseStream()))
            {
                string html = await reader.ReadToEndAsync();
                CookieManager.Keep(response.Cookies);
                return html;
            }
        }

        // What document.body.innerText gives: the body's text without tags, scripts and styles, a line a block.
        private static string InnerText(string html)
        {
            Match body = Regex.Match(html, "<body[^>]*>(.*?)(</body>|$)", RegexOptions.IgnoreCase | RegexOptions.Singleline);
            string text = body.Success ? body.Groups[1].Value : Regex.Replace(html, "<head.*?</head>", "", RegexOptions.IgnoreCase | RegexOptions.Singleline);
            text = Regex.Replace(text, "<(script|style)[^>]*>.*?</\\1>", "", RegexOptions.IgnoreCase | RegexOptions.Singleline);
            text = Regex.Replace(text, "<br[^>]*>|</(p|div|h[1-6]|li|tr|title)>", "\n", RegexOptions.IgnoreCase);
            text = WebUtility.HtmlDecode(Regex.Replace(text, "<[^>]*>", ""));
            var lines = text.Split('\n').Select(l => Regex.Replace(l, "\\s+", " ").Trim()).Where(l => l != "");
            return string.Join("\n", lines);
        }

        private static string Json(string text)
        {
            return "\"" + text.Replace("\\", "\\\\").Replace("\"", "\\\"").Replace("\n", "\\n").Replace("\r", "\\r").Replace("\t", "\\t") + "\"";
        }
    }
}
