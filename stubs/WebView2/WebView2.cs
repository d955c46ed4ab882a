// Stand-in for the WinForms control of the WebView2 browser engine (NuGet Microsoft.Web.WebView2), which
// does not run on this OS: see CoreWebView2.cs. The engine starts once the control has its window,
// and reports that later through the message loop, as the real one does.
using System;
using System.Drawing;
using System.Threading.Tasks;
using System.Windows.Forms;
using Microsoft.Web.WebView2.Core;

namespace Microsoft.Web.WebView2.WinForms
{
    public class CoreWebView2CreationProperties { }

    public class WebView2 : Control
    {
        private readonly TaskCompletionSource<bool> _handleCreated = new TaskCompletionSource<bool>(TaskCreationOptions.RunContinuationsAsynchronously);
        private Task _initialization;
        private Uri _source;

        public bool AllowExternalDrop { get; set; } = true;
        public CoreWebView2CreationProperties CreationProperties { get; set; }
        public Color DefaultBackgroundColor { get; set; } = Color.White;
        public double ZoomFactor { get; set; } = 1.0;
        public CoreWebView2 CoreWebView2 { get; private set; }

        public event EventHandler<CoreWebView2InitializationCompletedEventArgs> CoreWebView2InitializationCompleted;
        public event EventHandler<CoreWebView2WebMessageReceivedEventArgs> WebMessageReceived;

        /// <summary>Setting it before the engine is ready starts the engine and loads the address once it is.</summary>
        public Uri Source
        {
            get { return CoreWebView2 != null ? new Uri(CoreWebView2.Source) : _source; }
            set
            {
                _source = value;
                if (CoreWebView2 != null) CoreWebView2.Navigate(value.AbsoluteUri);
                else EnsureCoreWebView2Async();
            }
        }

        public Task EnsureCoreWebView2Async(CoreWebView2Environment environment = null)
        {
            return _initialization ?? (_initialization = Initialize());
        }

        public Task<string> ExecuteScriptAsync(string script)
        {
            return CoreWebView2.ExecuteScriptAsync(script);
        }

        private async Task Initialize()
        {
            await _handleCreated.Task;
            CoreWebView2 = new CoreWebView2();
            CoreWebView2.WebMessageReceived += (sender, e) => WebMessageReceived?.Invoke(this, e);
            CoreWebView2InitializationCompleted?.Invoke(this, new CoreWebView2InitializationCompletedEventArgs());
            if (_source != null) CoreWebView2.Navigate(_source.AbsoluteUri);
        }

        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            _handleCreated.TrySetResult(true);
        }
    }
}
