/*
 * Wraps a WebView2 browser in a WinForms user control with an optional address-and-button tool
 * strip, and reports navigation, page text, script messages, new-window requests and errors to the
 * host through public events. The constructor starts an asynchronous creation of the browser core,
 * with a cache folder under the startup path. The core's initialization handler then applies the
 * flag properties, attaches the navigation, resource and message handlers and injects the page
 * scripts, so those flags must be set before initialization finishes. Navigate normalizes an
 * address and loads it. NavigationCompleted updates the address box, history and buttons, then
 * reads the page body text. UI updates from other threads go through Invoke-based helper pairs,
 * and caught failures are routed to DetectErrorMsg, which raises SendErrorMsg.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.IO;

using Microsoft.Web.WebView2.Core;
using Microsoft.Web.WebView2.WinForms;
using Microsoft.Win32;
using System.Threading.Tasks;
using System.ComponentModel;

namespace draveVo.Utillities.WebBrowser
{
    public partial class ucWebBrowserWebView2 : UserControl
    {
        #region EventHandler
        #region Use Delegate C# BGW
        public delegate void TitleDocChangedHandler(string title);
        /// <summary>
        /// Signature of ItemChanged. After each successful navigation it receives the page URL, the
        /// document title and this control as sender, so a host with several browser controls can
        /// tell which one changed.
        /// </summary>
        public delegate void ItemChangedHandler(string url, string title, System.Windows.Forms.UserControl sender);
        /// <summary>
        /// ObjClick takes no arguments; toolStrip1_ItemClicked raises it for clicks on the top tool
        /// strip.
        /// </summary>
        public delegate void ObjClickHandler();
        public delegate void ActivatedHandler();
        /// <summary>
        /// Shared signature for the WebMessageReceived event, which passes on every message the
        /// page posts without filtering, unlike KeyDownCompleted and MouseDownCompleted.
        /// </summary>
        public delegate void WebMessageReceivedHandler(object sender, CoreWebView2WebMessageReceivedEventArgs e);
        public event ActivatedHandler Activated;
        public event ItemChangedHandler ItemChanged;
        public event ObjClickHandler ObjClick;
        #endregion

        #region Event NavigationCompleted
        /// <summary>
        /// Raised from GetWebContentAsync after a successful navigation. The content argument holds
        /// the body's innerText, decoded from the JSON string that the script call returns.
        /// </summary>
        public delegate void NavigationCompletedHandler(object sender, CoreWebView2NavigationCompletedEventArgs e, string content);
        public event NavigationCompletedHandler NavigationCompleted;
        public event WebMessageReceivedHandler WebMessageReceived;
        #endregion

        /// <summary>
        /// Caught exceptions and reported navigation or process failures end here. SubName is the
        /// MethodBase text of the reporting method and ErrorMsg is the plain message.
        /// </summary>
        public delegate void SendErrorMsgHandler(string SubName, string ErrorMsg);
        public event SendErrorMsgHandler SendErrorMsg;
        /// <summary>
        /// Gates the Enter key message twice. At core initialization it decides whether the keydown
        /// script is injected at all, and at message time whether KeyDownCompleted is raised.
        /// </summary>
        private bool _allowPreviewKeyDown;
        
        /// <summary>
        /// SendInformaionMsg carries user-facing text; InitializeWebView2 uses it for the bilingual
        /// install-or-update message when the browser could not be created.
        /// </summary>
        public delegate void SendInformationMsgHandler(string Msg);
        public event SendInformationMsgHandler SendInformaionMsg;
        /// <summary>
        /// ClickOpenLinkNewWindow receives the trimmed URL of each page request for a new window.
        /// The control suppresses the popup itself and leaves opening the URL to subscribers.
        /// </summary>
        public delegate void ClickOpenLinkNewWindowHandler(string url);
        public event ClickOpenLinkNewWindowHandler ClickOpenLinkNewWindow;
        /// <summary>
        /// Collection that the history worker fills from the registry and then assigns to the
        /// address box as its autocomplete source.
        /// </summary>
        private AutoCompleteStringCollection autoCompleteCollection = new AutoCompleteStringCollection();

        /// <summary>
        /// Raised only when AllowPreviewKeyDown is true and the page posts EnterPressed, which the
        /// injected keydown script sends for the Enter key.
        /// </summary>
        public event PreviewKeyDownHandler KeyDownCompleted;
        public delegate void PreviewKeyDownHandler(object sender, CoreWebView2WebMessageReceivedEventArgs e);

        /// <summary>
        /// Raised for each MouseDown message, which the script injected by AddEventsMouseDown posts
        /// on every mousedown in the page.
        /// </summary>
        public event PreviewMouseDownHandler MouseDownCompleted;
        public delegate void PreviewMouseDownHandler(object sender, CoreWebView2WebMessageReceivedEventArgs e);
        #endregion
        
        #region Property
        /// <summary>
        /// These flags are copied into CoreWebView2.Settings once, in the initialization handler.
        /// Changing them after the core exists does not alter the live settings.
        /// </summary>
        private bool _allowDevToolsEnabled = true;
        private bool _allowRightClick = true;
        private bool _allowZoom = true;
        private int _zoomFactor = -1;

        /// <summary>
        /// Holds the last successfully loaded URL. NavigationCompleted writes it, and assigning it
        /// from outside does not navigate.
        /// </summary>
        private string _url = "";
        public string Url
        {
            get { return _url; }
            set { _url = value; }
        }
        public bool AllowPreviewKeyDown
        {
            get { return _allowPreviewKeyDown; }
            set { _allowPreviewKeyDown = value; }
        }
        /// <summary>
        /// Applies one color to the control and to the browser; NavigationStarting copies this
        /// control's BackColor onto the browser again on each navigation. Before the browser exists
        /// the second assignment throws, and the error is reported through SendErrorMsg.
        /// </summary>
        public void SetBackColor(Color oColor)
        {
            try
            {
                this.BackColor = oColor;
                oWebView2.BackColor = oColor;
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }

        /// <summary>
        /// Header names and values added to each request the resource filter catches. The handler
        /// is attached only if this dictionary is non-empty when the core initializes, but its
        /// entries are read afresh on every request.
        /// </summary>
        private Dictionary<string, string> _CustomHeaders = new Dictionary<string, string>();
        public Dictionary<string, string> CustomHeaders
        {
            get { return _CustomHeaders; }
            set { _CustomHeaders = value; }
        }

        private Dictionary<string, string> _CustomCookies = new Dictionary<string, string>();
        public Dictionary<string, string> CustomCookies
        {
            get { return _CustomCookies; }
            set { _CustomCookies = value; }
        }
        /// <summary>
        /// Exposes the inner WebView2 directly. Setting it replaces the field only; it does not
        /// move handlers or add the new control to the panel.
        /// </summary>
        public WebView2 WebView2
        {
            get { return oWebView2; }
            set { oWebView2 = value; }
        }

        /// <summary>
        /// Initialization sets AreDefaultScriptDialogsEnabled to the negation of this flag, so true
        /// switches the built-in JavaScript dialogs off.
        /// </summary>
        private bool _areScriptErrorsSuspended;
        public bool AreScriptErrorsSuspended
        {
            get { return _areScriptErrorsSuspended; }
            set { _areScriptErrorsSuspended = value; }
        }
        private string _Name = "";
        /// <summary>
        /// This property hides the inherited Control.Name and only stores a string in _Name. The
        /// constructor resets it to empty after InitializeComponent has assigned the designer name.
        /// </summary>
        public string Name
        {
            get { return _Name; }
            set { _Name = value; }
        }
        private bool _allowNewWindowRequest;
        public bool AllowNewWindowRequest
        {
            get { return _allowNewWindowRequest; }
            set { _allowNewWindowRequest = value; }
        }
       
        public int ZoomFactor
        {
            get { return _zoomFactor; }
            set { _zoomFactor = value; }
        }
        private bool _showToolStrip;
        private Uri _Source;
        /// <summary>
        /// Setting Source passes the URI to the browser when the browser exists; before creation
        /// the value is only stored in _Source.
        /// </summary>
        public Uri Source
        {
            get { return _Source; }
            set
            {
                if (oWebView2 != null)
                {
                    oWebView2.Source = value;
                }
                _Source = value;
            }
        }

        private WebView2 oWebView2;
        /// <summary>
        /// Set only by CreateWebView2's catch. InitializeWebView2 uses it to tell a failed creation
        /// apart from one that is still in progress.
        /// </summary>
        private bool bIsWebView2CreateFailed;
        /// <summary>
        /// Mapped onto IsWebMessageEnabled. When false, page scripts cannot post messages, so
        /// neither message handler runs and the Enter and mouse-down events never fire.
        /// </summary>
        private bool _IsWebSecurityEnabled = true;
        public bool IsWebSecurityEnabled
        {
            get { return _IsWebSecurityEnabled; }
            set { _IsWebSecurityEnabled = value; }
        }
        public bool AllowDevToolsEnabled
        {
            get { return _allowDevToolsEnabled; }
            set { _allowDevToolsEnabled = value; }
        }
        /// <summary>
        /// Copied to the WebView2 setting that shows the browser's own link status bubble; the
        /// designer's ssButtomMenu strip stays hidden whatever this is set to.
        /// </summary>
        private bool bIsStatusBarEnabled;
        public bool IsStatusBarEnabled
        {
            get { return bIsStatusBarEnabled; }
            set { bIsStatusBarEnabled = value; }
        }
        public bool AllowZoom
        {
            get { return _allowZoom; }
            set { _allowZoom = value; }
        }
        public bool AllowRightClick
        {
            get { return _allowRightClick; }
            set { _allowRightClick = value; }
        }
        /// <summary>
        /// Read in Load to show or hide the tool strip and its one-pixel border, and on each Resize
        /// to decide whether the address box width is recomputed.
        /// </summary>
        public bool ShowToolStrip
        {
            get { return _showToolStrip; }
            set { _showToolStrip = value; }
        }
        #endregion
        
        #region Constructor
        /// <summary>
        /// InitializeComponent must run first because CreateWebView2 adds the browser to pnlMain.
        /// CreateWebView2 is async void, so the constructor returns at its first await. Load can
        /// therefore run while oWebView2 is still null, and the later null checks allow for that.
        /// </summary>
        public ucWebBrowserWebView2()
        {
            try
            {
                InitializeComponent();
                CreateWebView2();
                this.Name = "";
                this.Load += new System.EventHandler(this.wcWebBrowserWebView2_Load);
                this.Resize += new System.EventHandler(this.wcWebBrowserWebView2_Resize);
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        /// <summary>
        /// Creates the runtime environment with the cache folder as user data folder and a null
        /// browser folder, so the installed runtime is used. Any failure here, such as no runtime
        /// being found, sets bIsWebView2CreateFailed. In an async method
        /// MethodBase.GetCurrentMethod reports the state machine's MoveNext, so errors from this
        /// method carry that label.
        /// </summary>
        private async void CreateWebView2()
        {
            try
            {
                // Tạo đường dẫn tới thư mục lưu cache của WebView2
                string webViewCacheFolder = Path.Combine(Application.StartupPath, "tordanoStockPickUpWebView2Cache");

                // Kiểm tra thư mục tồn tại, nếu chưa tồn tại thì tạo mới
                if (!Directory.Exists(webViewCacheFolder))
                {
                    Directory.CreateDirectory(webViewCacheFolder);
                }

                // Tạo môi trường WebView2 với thư mục cache đã chỉ định
                CoreWebView2Environment environment = await CoreWebView2Environment.CreateAsync(null, webViewCacheFolder);

                // Tạo control WebView2
                this.oWebView2 = new Microsoft.Web.WebView2.WinForms.WebView2
                {
                    AllowExternalDrop = true,
                    CreationProperties = null,
                    DefaultBackgroundColor = System.Drawing.Color.White,
                    Dock = System.Windows.Forms.DockStyle.Fill,
                    Location = new System.Drawing.Point(0, 0),
                    Name = "oWebView2",
                    TabIndex = 0,
                    ZoomFactor = 1.0
                };


                // Settings, navigation events and injected scripts are all attached in this handler;
                // it is attached before the core starts, so it runs however long creation takes.
                this.oWebView2.CoreWebView2InitializationCompleted += oWebView21_CoreWebView2InitializationCompleted;

                // Thêm control vào giao diện chính
                this.pnlMain.Controls.Add(this.oWebView2);

                // Đảm bảo CoreWebView2 đã được khởi tạo xong
                await this.oWebView2.EnsureCoreWebView2Async(environment);

               
                // Attached after EnsureCoreWebView2Async returns. This wrapper-level handler
                // forwards every message to WebMessageReceived, while the core-level handler added
                // during initialization filters for the two script messages, so both run for each
                // message.
                oWebView2.WebMessageReceived += WebView2_WebMessageReceived;

              
            }
            catch (Exception ex)
            {
                bIsWebView2CreateFailed = true;
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }

        /// <summary>
        /// Reads the Internet Explorer TypedURLs key in the current user's hive. Null or empty
        /// values are skipped, and a missing key gives an empty list. On a registry error the error
        /// is reported and whatever was gathered is still returned. It runs on the background
        /// worker thread.
        /// </summary>
        private List<string> GetInternetExplorerHistory()
        {
            List<string> urls = new List<string>();

            try
            {
                using (RegistryKey key = Registry.CurrentUser.OpenSubKey(@"Software\Microsoft\Internet Explorer\TypedURLs"))
                {
                    if (key != null)
                    {
                        foreach (string valueName in key.GetValueNames())
                        {
                            // GetValue can return null; the null-conditional call keeps that from
                            // throwing, and the empty check then skips the value.
                            string url = key.GetValue(valueName)?.ToString();
                            if (!string.IsNullOrEmpty(url))
                            {
                                urls.Add(url);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }

            return urls;
        }
        /// <summary>
        /// Returns the Internet Explorer Start Page value, or an empty string when the key or the
        /// value is missing or the read fails. Navigate then only clears the address box.
        /// </summary>
        private string GetInternetExplorerHomePage()
        {
            try
            {
                using (RegistryKey key = Registry.CurrentUser.OpenSubKey(@"Software\Microsoft\Internet Explorer\Main"))
                {
                    if (key != null)
                    {
                        object startPageValue = key.GetValue("Start Page");
                        if (startPageValue != null)
                        {
                            return startPageValue.ToString();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);

            }
            return "";
        }

        #endregion

        #region Events
        /// <summary>
        /// Resizes the address box only while the tool strip is meant to be shown; otherwise its
        /// width stays at the designer's 600.
        /// </summary>
        private void wcWebBrowserWebView2_Resize(object sender, EventArgs e)
        {
            try
            {
                if (_showToolStrip)
                {
                    ResizeCombobox();
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        /// <summary>
        /// Visibility is fixed from ShowToolStrip at load time, so changing the property later has
        /// no effect here. The history load is started on a worker first, and then the button and
        /// address state is set.
        /// </summary>
        private void wcWebBrowserWebView2_Load(object sender, System.EventArgs e)
        {
            try
            {
                if (_showToolStrip)
                {
                    tsTopMenu.Visible = true;
                    pnlTopBorder.Visible = true;
                }
                else
                {
                    tsTopMenu.Visible = false;
                    pnlTopBorder.Visible = false;
                }


                InitialWebBrowserHistory();

                InitializeWebView2();
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        /// <summary>
        /// Handles messages from the injected scripts. Both sides are trimmed and lower-cased, so "
        /// enterpressed " matches EnterPressed. An Enter message with AllowPreviewKeyDown false
        /// falls to the second test, fails it and raises nothing. If the message cannot be read as
        /// a string, the exception is reported instead.
        /// </summary>
        private void CoreWebView2_WebMessageReceived(object sender, CoreWebView2WebMessageReceivedEventArgs e)
        {
            string receivedMessage = "";

            try
            {
                // Get the message sent from JavaScript
                receivedMessage = e.TryGetWebMessageAsString();

                // Check if the message is "EnterPressed"
                if (AllowPreviewKeyDown && receivedMessage is not null && receivedMessage.Trim().ToLower() == "EnterPressed".Trim().ToLower())
                {
                    KeyDownCompleted?.Invoke(sender, e);
                }
                else if (receivedMessage is not null && receivedMessage.Trim().ToLower() == "MouseDown".Trim().ToLower())
                {
                    MouseDownCompleted?.Invoke(sender, e);
                }

            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        /// <summary>
        /// The combo gets a fresh empty custom source at once, so autocomplete is configured before
        /// the registry read finishes. The worker later replaces it with autoCompleteCollection,
        /// and RunWorkerCompleted disposes the worker.
        /// </summary>
        private void InitialWebBrowserHistory()
        {
            try
            {
                this.cmbUrl.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest;
                this.cmbUrl.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource;
                this.cmbUrl.AutoCompleteCustomSource = new System.Windows.Forms.AutoCompleteStringCollection();

                BackgroundWorker bg = new BackgroundWorker();
                bg.DoWork += bgInitialWebBrowserHistory_DoWork;
                bg.RunWorkerCompleted += bgInitialWebBrowserHistory_RunWorkerCompleted;
                bg.RunWorkerAsync();
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }

        /// <summary>
        /// Runs in Load. Back and forward start disabled until NavigationCompleted sets them from
        /// CanGoBack and CanGoForward.
        /// </summary>
        private void InitializeWebView2()
        {
            try
            {
                if (this.cmbUrl != null)
                {
                    SetControlForeColor(this.cmbUrl, Color.Black);
                }
                else
                {
                    DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), "this.cmbUrl is null", null);
                }

                if (this.btnBack != null)
                {
                    this.btnBack.Enabled = false;
                }
                else
                {
                    DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), "this.btnBack is null", null);
                }
                if (this.btnForward != null)
                {
                    this.btnForward.Enabled = false;
                }
                else
                {
                    DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), "this.btnForward is null", null);
                }

                // With no Source yet, the address box is left as it is; only a failed creation gives
                // the Edge install message.
                if (this.oWebView2 is not null && this.oWebView2.Source is not null)
                {
                    if (this.cmbUrl is not null)
                    {
                        SetControlText(this.cmbUrl, this.oWebView2.Source.ToString());
                    }
                }
                else if(this.oWebView2 is null && bIsWebView2CreateFailed)
                {
                    DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), "this.oWebView2 is null [Please install or update Microsoft Edge to the latest version to continue!!!]", null);
                    SetInformationMsg("Please install or update Microsoft Edge to the latest version to continue!!!\n\nกรุณาทำการ ติดตั้ง หรือ อัพเดท Microsoft Edge เป็นเวอร์ชันล่าสุดก่อนการเข้าใช้งาน!!!");
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        /// <summary>
        /// Runs before every navigation. It colors the address box by scheme, copies this control's
        /// BackColor onto the browser, and cancels and redirects any URI that contains all three
        /// fixed path segments.
        /// </summary>
        private void CoreWebView2_NavigationStarting(object sender, CoreWebView2NavigationStartingEventArgs e)
        {
            try
            {
                CheckHttpsUrlColor(e.Uri.ToString());
                oWebView2.BackColor = this.BackColor;
                if(e.Uri.Contains("/null/") && e.Uri.Contains("/tordano-stockpickup-pro/") && e.Uri.Contains("/payment"))
                {
                    e.Cancel = true;

                    StringBuilder urlBuilder = new StringBuilder();

                    string strWebURL = "";
                    string[] lst = null;


                    // This first split result is overwritten below and never used; the target
                    // is built from the slash split.
                    lst = e.Uri.ToString().Split(new string[] { "/null/" }, StringSplitOptions.None);
                    strWebURL = lst[0];

                    // Tách đường dẫn thành các phần

                    lst = e.Uri.ToString().Split(new string[] { "/" }, StringSplitOptions.None);
                    // Lấy phần đầu của đường dẫn
                    for (int i = 0; i < lst.Length; i++)
                    {
                        if (i <= 2)
                        {
                            // The slash goes only between parts, so the empty second part becomes
                            // the double slash after the scheme.
                            if (urlBuilder.Length > 0)
                            {
                                urlBuilder.Append("/");
                            }
                            urlBuilder.Append(lst[i]);

                        }
                        else
                        {
                            break;
                        }
                    }


                    // Thêm "/Program/tordano-stockpickup-pro/package" sau phần đầu của đường dẫn
                    urlBuilder.Append("/Program/tordano-stockpickup-pro/package");


                    strWebURL = urlBuilder.ToString();

                    // Navigate takes the normal path, so this redirect raises NavigationStarting
                    // again. The built package path has neither the null nor the payment segment,
                    // so it is not cancelled a second time.
                    this.Navigate(strWebURL);



                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }

        /// <summary>
        /// An empty name deletes every cookie. A non-empty name fetches all cookies, deletes only
        /// the first one whose name matches exactly, and returns. Nothing happens until the core
        /// exists, and errors from the async calls are reported rather than thrown to the awaiting
        /// caller.
        /// </summary>
        public async Task ClearCookies(string strCookieName = "")
        {
            try
            {
                if (this.oWebView2 != null && this.oWebView2.CoreWebView2 != null)
                {
                    CoreWebView2CookieManager cookieManager = this.oWebView2.CoreWebView2.CookieManager;
                    if (cookieManager != null)
                    {
                        if (strCookieName != "")
                        {
                            // Lấy danh sách tất cả cookie
                            var cookies = await cookieManager.GetCookiesAsync(null);
                            if (cookies != null && cookies.Count > 0 && strCookieName != "")
                            {
                                foreach (var cookie in cookies)
                                {
                                    if (!string.IsNullOrEmpty(strCookieName) && cookie.Name == strCookieName)
                                    {
                                        cookieManager.DeleteCookie(cookie);
                                        return; 
                                    }
                                }
                                         
                            }
                        }
                        else
                        {
                            cookieManager.DeleteAllCookies();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }

        /// <summary>
        /// Runs once core creation ends and is the only place where settings, handlers and scripts
        /// are attached. Whether creation worked is judged by CoreWebView2 being non-null rather
        /// than by e.IsSuccess.
        /// </summary>
        private void oWebView21_CoreWebView2InitializationCompleted(object sender, CoreWebView2InitializationCompletedEventArgs e)
        {
            try
            {
                if (oWebView2 is not null && oWebView2.CoreWebView2 is not null && oWebView2.CoreWebView2.Settings is not null)
                {
                    this.oWebView2.CoreWebView2.Settings.IsZoomControlEnabled = AllowZoom;
                    this.oWebView2.CoreWebView2.Settings.AreDefaultContextMenusEnabled = AllowRightClick;
                    this.oWebView2.CoreWebView2.Settings.AreDevToolsEnabled = AllowDevToolsEnabled;
                    this.oWebView2.CoreWebView2.Settings.AreDefaultScriptDialogsEnabled = !AreScriptErrorsSuspended;
                    this.oWebView2.CoreWebView2.Settings.IsWebMessageEnabled = IsWebSecurityEnabled;
                    this.oWebView2.CoreWebView2.Settings.IsStatusBarEnabled = IsStatusBarEnabled;
                }


                if (oWebView2 is not null && oWebView2.CoreWebView2 is not null)
                {
                    oWebView2.CoreWebView2.NavigationCompleted += CoreWebView2_NavigationCompleted;
                }
                if (oWebView2 is not null && oWebView2.CoreWebView2 is not null)
                {
                    oWebView2.CoreWebView2.NavigationStarting += new EventHandler<CoreWebView2NavigationStartingEventArgs>(CoreWebView2_NavigationStarting);
                    oWebView2.CoreWebView2.ProcessFailed += new EventHandler<CoreWebView2ProcessFailedEventArgs>(CoreWebView2_ProcessFailed);
                }

                // The Enter script is injected only when AllowPreviewKeyDown is already true at
                // init time; setting it later still gates raising the event in
                // CoreWebView2_WebMessageReceived, but no script sends the message.
                if (AllowPreviewKeyDown && oWebView2 is not null && oWebView2.CoreWebView2 is not null)
                {
                    // The registration call is not awaited, so the script is added asynchronously
                    // and applies to documents created afterwards.
                    this.oWebView2.CoreWebView2.AddScriptToExecuteOnDocumentCreatedAsync(@"document.addEventListener('keydown', function(event) {
                    if (event.key === 'Enter') {
                        window.chrome.webview.postMessage('EnterPressed');
                    }
                });");
                }

                // The mouse-down script is injected regardless of any flag, so MouseDownCompleted
                // can fire on every page.
                AddEventsMouseDown();
                if (oWebView2 is not null && oWebView2.CoreWebView2 is not null)
                {
                    oWebView2.CoreWebView2.NewWindowRequested += CoreWebView2_NewWindowRequested;
                }
                // Called without a URL, so when custom headers exist the filter covers every
                // request.
                AddEventWebResourceRequest();

                if (oWebView2 is not null && oWebView2.CoreWebView2 is not null)
                {
                    oWebView2.CoreWebView2.WebMessageReceived += new EventHandler<CoreWebView2WebMessageReceivedEventArgs>(CoreWebView2_WebMessageReceived);

                }

            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }

        /// <summary>
        /// With an empty URL the filter pattern is "*" for every resource context; with a URL, only
        /// its host name becomes the pattern. Nothing is attached when CustomHeaders is empty or
        /// the core is missing, so headers added later are never sent.
        /// </summary>
        private void AddEventWebResourceRequest(string strUrl = "")
        {
            try
            {
                if (this.CustomHeaders != null && this.CustomHeaders.Count > 0 && oWebView2 is not null && oWebView2.CoreWebView2 is not null)
                {
                    oWebView2.CoreWebView2.WebResourceRequested += CoreWebView2_WebResourceRequested;

                    if (strUrl is null || strUrl == "")
                    {
                        oWebView2.CoreWebView2.AddWebResourceRequestedFilter("*", CoreWebView2WebResourceContext.All);
                    }
                    else
                    {
                        string strHost = "";
                        if (Uri.TryCreate(strUrl, UriKind.Absolute, out Uri uri))
                        {
                            strHost = uri.Host;
                        }
                        oWebView2.CoreWebView2.AddWebResourceRequestedFilter(strHost, CoreWebView2WebResourceContext.All);
                    }
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        /// <summary>
        /// Registers a page script that posts MouseDown on each mousedown;
        /// CoreWebView2_WebMessageReceived turns that message into MouseDownCompleted.
        /// </summary>
        private void AddEventsMouseDown()
        {
            try
            {
                if (oWebView2 is not null && oWebView2.CoreWebView2 is not null)
                {
                    this.oWebView2.CoreWebView2.AddScriptToExecuteOnDocumentCreatedAsync(@"
                document.addEventListener('mousedown', (event) => {
                    window.chrome.webview.postMessage('MouseDown');
                });
            ");
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        private void CoreWebView2_WebResourceRequested(object sender, CoreWebView2WebResourceRequestedEventArgs e)
        {
            try
            {
                SetCustomHeaders(e);
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        /// <summary>
        /// Each dictionary entry is written with SetHeader, which replaces a header of the same
        /// name, so an entry overrides the value the page would send. Because the filter uses
        /// context All, image, script and document requests all get the headers.
        /// </summary>
        private void SetCustomHeaders(CoreWebView2WebResourceRequestedEventArgs e)
        {
            try
            {
                string strKey = "";
                string strValue = "";
                if (this.CustomHeaders != null && this.CustomHeaders.Count > 0)
                {
                    CoreWebView2WebResourceRequest webResourceRequest = e.Request;
                    foreach (KeyValuePair<string, string> kv in CustomHeaders)
                    {
                        strKey = kv.Key;
                        strValue = kv.Value;
                        webResourceRequest.Headers.SetHeader(strKey, strValue);
                    }
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        /// <summary>
        /// Marking the request handled stops WebView2 from opening its own popup; the URL goes to
        /// the host through ClickOpenLinkNewWindow instead.
        /// </summary>
        private void CoreWebView2_NewWindowRequested(object sender, CoreWebView2NewWindowRequestedEventArgs e)
        {
            try
            {
                e.Handled = true; // ป้องกันการเปิดหน้าใหม่

                HandleNewWindowRequestedAsync(e);

            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        /// <summary>
        /// There is no try block here: a URI that new Uri rejects throws into the caller's catch
        /// and is reported there.
        /// </summary>
        private void HandleNewWindowRequestedAsync(CoreWebView2NewWindowRequestedEventArgs e)
        {
            // ดึง URL จาก event และเปิดหน้าต่างใหม่
            string url = e.Uri;
            OpenInNewWindow(new Uri(url));
        }
        /// <summary>
        /// The URL is trimmed, and the event is raised only when the URL is non-empty and someone
        /// is subscribed.
        /// </summary>
        private void OpenInNewWindow(Uri uri)
        {
            string strUrl = "";
            try
            {
                strUrl = uri.ToString().Trim();
                if (strUrl != "")
                {
                    ClickOpenLinkNewWindow?.Invoke(strUrl);
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        private void WebView_DOMContentLoaded(object sender, CoreWebView2DOMContentLoadedEventArgs e)
        {
            try
            {
                if (Activated != null)
                {
                    Activated();
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        /// <summary>
        /// Raises SendInformaionMsg when someone is subscribed; otherwise the message is dropped.
        /// </summary>
        private void SetInformationMsg(string msg)
        {
            try
            {
                if (SendInformaionMsg is not null)
                {
                    SendInformaionMsg(msg);
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        /// <summary>
        /// Callers pass MethodBase.GetCurrentMethod().ToString(), for example "Void
        /// btnGo_Click(System.Object, System.EventArgs)", plus the message text. SendErrorMsg
        /// subscribers receive exactly those two strings, and with no subscriber the error is
        /// dropped. The stack-frame work has its own try, so a failure there does not stop
        /// SendErrorMsg being raised.
        /// </summary>
        private void DetectErrorMsg(string strMethodName, string ex, Exception oEx)
        {
            try
            {
                if (oEx is not null)
                {
                    var trace = new StackTrace(oEx, true);
                    var frame = trace.GetFrames()?.FirstOrDefault(f => f.GetFileLineNumber() > 0);
                    string file = frame?.GetFileName() ?? "N/A";
                    int line = frame?.GetFileLineNumber() ?? 0;
                    string method = frame?.GetMethod()?.Name ?? "N/A";

                    var str = "[Exception Type] " + oEx.GetType().FullName + "\n" + "[Message] " + oEx.Message + "\n" + "[Source] " + oEx.Source + "\n" + "[Method] " + method + "\n" + "[File] " + file + "\n" + string.Format("[Line] {0}\n", line) + "[StackTrace]\n" + oEx.StackTrace;
                }
                else
                {
                    var str = "[Message] " + ex + "\n" + "[Exception] is null.";
                }
            }
            catch (Exception errr)
            {
                var str = "[Message] " + ex + "\n" + "[" + "Error Analyzing Exception" + "] " + errr.Message;

            }
            if (this.SendErrorMsg is not null)
            {
                SendErrorMsg(strMethodName, ex);
            }
        }
        private void btnGo_Click(object sender, EventArgs e)
        {
            string strUrl = this.cmbUrl.Text.Trim();
            try
            {
                Navigate(strUrl);
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        /// <summary>
        /// Each toolbar command below does nothing until the core exists, because every one of them
        /// checks CoreWebView2 first.
        /// </summary>
        private void btnBack_Click(object sender, EventArgs e)
        {
            try
            {
                if (oWebView2 is not null && this.oWebView2.CoreWebView2 is not null)
                {
                    this.oWebView2.CoreWebView2.GoBack();
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        private void btnForward_Click(object sender, EventArgs e)
        {
            try
            {
                if (oWebView2 is not null && this.oWebView2.CoreWebView2 is not null)
                {
                    this.oWebView2.CoreWebView2.GoForward();
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        private void btnStop_Click(object sender, EventArgs e)
        {
            try
            {
                if (oWebView2 is not null && this.oWebView2.CoreWebView2 is not null)
                {
                    this.oWebView2.CoreWebView2.Stop();
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        private void btnRefresh_Click(object sender, EventArgs e)
        {
            try
            {
                if (oWebView2 is not null && this.oWebView2.CoreWebView2 is not null)
                {
                    this.oWebView2.CoreWebView2.Reload();
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        /// <summary>
        /// Uses the Internet Explorer start page from the registry. When none is set, the empty
        /// address only clears the address box.
        /// </summary>
        private void btnHome_Click(object sender, EventArgs e)
        {
            string strUrl = "";
            try
            {
                strUrl = GetInternetExplorerHomePage();
                Navigate(strUrl);
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        /// <summary>
        /// ShowPrintUI opens the browser's print dialog for the current page.
        /// </summary>
        private void btnPrint_Click(object sender, EventArgs e)
        {
            try
            {
                if (oWebView2 is not null && this.oWebView2.CoreWebView2 is not null)
                {
                    this.oWebView2.CoreWebView2.ShowPrintUI();
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }

        /// <summary>
        /// Gives the address box what is left of the strip after the seven buttons and an 80-pixel
        /// margin, with a minimum of 300. With the designer sizes: 1143 - (46+56+74+55+70+64+56 =
        /// 421) - 80 = 642. A 700-wide strip gives 199, which becomes 300.
        /// </summary>
        private void ResizeComboboxProcess()
        {
            try
            {
                double minWidth = 300;
                double width = 0;


                width = tsTopMenu.Width - btnGo.Width - btnBack.Width - btnForward.Width - btnStop.Width - btnRefresh.Width - btnHome.Width - btnPrint.Width - 80;
                if (width < minWidth)
                {
                    width = minWidth;
                }

                this.cmbUrl.Width = (int)width;

            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        /// <summary>
        /// Only Label, ComboBox, TextBox and ToolStripComboBox are recolored, and other objects are
        /// ignored. cmbUrl is a ToolStripComboBox, so it reaches the last branch, not the ComboBox
        /// one.
        /// </summary>
        private void SetControlForeColorProcess(object oitem, Color oColor)
        {
            try
            {
                if (oitem is Label)
                {
                    Label labl = oitem as Label;
                    labl.ForeColor = oColor;
                }
                else if (oitem is ComboBox)
                {
                    ComboBox cmb = oitem as ComboBox;
                    cmb.ForeColor = oColor;
                }
                else if (oitem is TextBox)
                {
                    TextBox txt = oitem as TextBox;
                    txt.ForeColor = oColor;
                }
                else if (oitem is ToolStripComboBox)
                {
                    ToolStripComboBox cmb = oitem as ToolStripComboBox;
                    cmb.ForeColor = oColor;
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        /// <summary>
        /// Uses the same type checks as the fore-color helper, applied to BackColor.
        /// </summary>
        private void SetControlBackColorProcess(object oitem, Color oColor)
        {
            try
            {
                if (oitem is Label)
                {
                    Label lbl = oitem as Label;
                    lbl.BackColor = oColor;
                }
                else if (oitem is ComboBox)
                {
                    ComboBox cmb = oitem as ComboBox;
                    cmb.BackColor = oColor;
                }
                else if (oitem is TextBox)
                {
                    TextBox txt = oitem as TextBox;
                    txt.BackColor = oColor;
                }
                else if (oitem is ToolStripComboBox)
                {
                    ToolStripComboBox cmb = oitem as ToolStripComboBox;
                    cmb.BackColor = oColor;
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        /// <summary>
        /// A null item returns early. For a ProgressBar the text is parsed as an integer, 0 if
        /// parsing fails, and capped at Maximum: "150" with Maximum 100 sets 100.
        /// </summary>
        private void SetControlTextProcess(object oitem, string strRet)
        {
            try
            {
                if (oitem is null)
                {
                    return;
                }

                if (oitem is Label)
                {
                    Label lbl = oitem as Label;
                    lbl.Text = strRet;
                }
                else if (oitem is ProgressBar)
                {
                    int val = 0;
                    Int32.TryParse(strRet, out val);
                    ProgressBar pgb = oitem as ProgressBar;
                    if (val > pgb.Maximum)
                    {
                        val = pgb.Maximum;
                    }
                    pgb.Value = val;
                    pgb.Refresh();
                }
                else if (oitem is ComboBox)
                {
                    ComboBox cmb = oitem as ComboBox;
                    cmb.Text = strRet;
                }
                else if (oitem is TextBox)
                {
                    TextBox txt = oitem as TextBox;
                    txt.Text = strRet;
                }
                else if (oitem is ToolStripComboBox)
                {
                    ToolStripComboBox cmb = oitem as ToolStripComboBox;
                    cmb.Text = strRet;
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        /// <summary>
        /// Called from the worker thread. There the delegate is called directly, without
        /// marshalling; the marshalling happens inside SetComboBoxCustomSourceProcess, which checks
        /// InvokeRequired itself.
        /// </summary>
        private void SetComboxBoxCustomSource(List<string> urls)
        {
            try
            {
                if (this.InvokeRequired)
                {
                    SetComboBoxCustomSourceHandler oCbcs = new SetComboBoxCustomSourceHandler(SetComboBoxCustomSourceProcess);
                    oCbcs(urls);
                }
                else
                {
                    SetComboBoxCustomSourceProcess(urls);
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        /// <summary>
        /// On the UI thread the URLs are appended to the shared collection, which then replaces the
        /// combo's custom source. From another thread, Invoke re-enters this method on the UI
        /// thread and blocks the worker until it returns.
        /// </summary>
        private void SetComboBoxCustomSourceProcess(List<string> urls)
        {
            try
            {
                if (this.InvokeRequired)
                {
                    SetAutoCompleteCustomSourceCallback d = new SetAutoCompleteCustomSourceCallback(SetComboBoxCustomSourceProcess);
                    this.Invoke(d, new object[] { urls });
                }
                else
                {
                    autoCompleteCollection.AddRange(urls.ToArray());
                    this.cmbUrl.AutoCompleteCustomSource = autoCompleteCollection;
                }


            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        /// <summary>
        /// The Invoke helpers all follow one pattern: called off the UI thread, they run their
        /// Process method synchronously through Invoke; otherwise they call it directly.
        /// </summary>
        private void ResizeCombobox()
        {
            try
            {
                if (this.InvokeRequired)
                {
                    ResizeComboboxHandler oCbcs = new ResizeComboboxHandler(ResizeComboboxProcess);
                    this.Invoke(oCbcs, new object[0]);
                }
                else
                {
                    ResizeComboboxProcess();
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        private void SetControlForeColor(object oitem, Color oColor)
        {
            try
            {
                if (this.InvokeRequired)
                {
                    SetControlForeColorHandler oJfi = new SetControlForeColorHandler(SetControlForeColorProcess);
                    this.Invoke(oJfi, new object[] { oitem, oColor });
                }
                else
                {
                    SetControlForeColorProcess(oitem, oColor);
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        private void SetControlBackColor(object oitem, Color oColor)
        {
            try
            {
                if (this.InvokeRequired)
                {
                    SetControlBackColorHandler oJfi = new SetControlBackColorHandler(SetControlBackColorProcess);
                    this.Invoke(oJfi, new object[] { oitem, oColor });
                }
                else
                {
                    SetControlBackColorProcess(oitem, oColor);
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        /// <summary>
        /// Used by Navigate and NavigationCompleted to write the address box, which may happen from
        /// a thread other than the UI thread.
        /// </summary>
        private void SetControlText(object oitem, string strRet)
        {
            try
            {
                if (this.InvokeRequired)
                {
                    SetControlTextHandler oSct = new SetControlTextHandler(SetControlTextProcess);
                    this.Invoke(oSct, new object[] { oitem, strRet });
                }
                else
                {
                    SetControlTextProcess(oitem, strRet);
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }

        /// <summary>
        /// Handles the end of each navigation. The address box is first colored from strCurLoadUrl,
        /// the address last passed to Navigate, and on success it is recolored from the actual
        /// source, since redirects or in-page links can differ from that address. A failure is
        /// reported with its WebErrorStatus and the requested address.
        /// </summary>
        private async void CoreWebView2_NavigationCompleted(object sender, CoreWebView2NavigationCompletedEventArgs e)
        {
            string strUrl = "";
            try
            {
                CheckHttpsUrlColor(strCurLoadUrl);
                if (e.IsSuccess)
                {
                    // Logic to run when navigation is successful
                    strUrl = this.oWebView2.CoreWebView2.Source.ToString();

                    CheckHttpsUrlColor(strUrl);

                    Url = strUrl;

                    string strTitle = oWebView2.CoreWebView2.DocumentTitle;
                    ItemChanged?.Invoke(strUrl, strTitle, this);

                    // The history flags are read after the navigation has completed, so the
                    // buttons match the new position in the history.
                    btnBack.Enabled = oWebView2.CoreWebView2.CanGoBack;
                    btnForward.Enabled = oWebView2.CoreWebView2.CanGoForward;

                    // New URLs go to the top of the drop-down, most recent first. An exact repeat
                    // is not added again, so each URL appears in the list only once.
                    if (!cmbUrl.Items.Contains(strUrl))
                    {
                        cmbUrl.Items.Insert(0, strUrl); // Chèn vào đầu danh sách  
                    }

                    // This adds to whichever collection is assigned at the time: the fresh one
                    // from InitialWebBrowserHistory or the filled shared one.
                    if (!this.cmbUrl.AutoCompleteCustomSource.Contains(strUrl))
                    {
                        this.cmbUrl.AutoCompleteCustomSource.Add(strUrl);
                    }

                    this.SetControlText(cmbUrl, strUrl);

                    // This awaited script call finishes before GetWebContentAsync runs, so the
                    // page text is read only after it returns.
                    await oWebView2.CoreWebView2.ExecuteScriptAsync("await new Promise(r => setTimeout(r, 500));");

                    await GetWebContentAsync(sender, e);


                }
                else
                {
                    string msg = string.Format("{0} : {1}, Url : {2}", "NavigationFailed", e.WebErrorStatus, this.strCurLoadUrl);
                    DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), msg, null);
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }

        /// <summary>
        /// ExecuteScriptAsync returns its result as JSON, so a string arrives quoted and escaped.
        /// Quoted text holding an escaped line break loses its outer quotes, and Regex.Unescape
        /// turns the escape into a real line break. A non-string result such as null keeps its raw
        /// JSON text. The text goes out through NavigationCompleted, and the return value is always
        /// empty.
        /// </summary>
        private async Task<string> GetWebContentAsync(object sender, CoreWebView2NavigationCompletedEventArgs e)
        {
            if (this.oWebView2.CoreWebView2 is not null)
            {
                // Get the full text content of the web page
                string script = "document.body.innerText";  // Script to get all text
                string documentBodyText = await oWebView2.CoreWebView2.ExecuteScriptAsync(script);

                // Clean up the result if needed (optional)
                if (documentBodyText.Length >= 2 && documentBodyText.StartsWith("\"") && documentBodyText.EndsWith("\""))
                {
                    documentBodyText = Regex.Unescape(documentBodyText.Substring(1, documentBodyText.Length - 2));
                }

                // Fire the event with the content
                NavigationCompleted?.Invoke(sender, e, documentBodyText);

            }
            return string.Empty;
        }

        /// <summary>
        /// Reports the failed process's reason, exit code and description through SendErrorMsg; the
        /// control takes no recovery step of its own.
        /// </summary>
        private void CoreWebView2_ProcessFailed(object sender, CoreWebView2ProcessFailedEventArgs e)
        {
            try
            {
                string msg = string.Format("{0}, Reason : {1}, Exit Code : {2}, ProcessDescription : {3}", "ProcessFailed", e.Reason, e.ExitCode, e.ProcessDescription.ToString());
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), msg, null);
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        /// <summary>
        /// The script is started but not awaited, so its result is discarded and this method
        /// returns before the script finishes.
        /// </summary>
        public void ExecuteScript(string script)
        {
            try
            {
                if (oWebView2 is not null)
                {
                    oWebView2.ExecuteScriptAsync(script);
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        /// <summary>
        /// Delegate types used to marshal the helper calls onto the UI thread through Invoke.
        /// </summary>
        delegate void SetComboBoxCustomSourceHandler(List<string> urls);
        private delegate void SetAutoCompleteCustomSourceCallback(List<string> urls);
        private delegate void ResizeComboboxHandler();
        private delegate void SetControlForeColorHandler(object oitem, Color oColor);
        private delegate void SetControlBackColorHandler(object oitem, Color oColor);
        private delegate void SetControlTextHandler(object oitem, string strRet);
        /// <summary>
        /// Runs on a thread-pool thread. An empty history list skips the UI update entirely.
        /// </summary>
        private void bgInitialWebBrowserHistory_DoWork(object sender, DoWorkEventArgs e)
        {
            try
            {
                List<string> urls = GetInternetExplorerHistory();
                if (urls is not null && urls.Count > 0)
                {
                    SetComboxBoxCustomSource(urls);
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        /// <summary>
        /// Disposes the finished worker; clearing sender only affects the local parameter.
        /// </summary>
        private void bgInitialWebBrowserHistory_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            try
            {
                BackgroundWorker bg = sender as BackgroundWorker;
                if (bg is not null)
                {
                    bg.Dispose();
                }
                sender = null;
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }

        /// <summary>
        /// Forwards every web message to WebMessageReceived unchanged, including the EnterPressed
        /// and MouseDown messages.
        /// </summary>
        private void WebView2_WebMessageReceived(object sender, CoreWebView2WebMessageReceivedEventArgs e)
        {
            try
            {
                if (WebMessageReceived is not null)
                {
                    WebMessageReceived(sender, e);
                }

            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        #endregion

        /// <summary>
        /// Enter in the address box navigates to its trimmed text, by the same path as the Go
        /// button.
        /// </summary>
        private void cmbUrl_KeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                if (e.KeyCode == Keys.Enter)
                {
                    string strUrl = this.cmbUrl.Text.Trim();
                    Navigate(strUrl);
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        #region 메소드

        /// <summary>
        /// Loads the string as an HTML document in place of the current page; nothing happens
        /// before the core exists.
        /// </summary>
        public void SetDocumentText(string strContent)
        {
            try
            {
                if (oWebView2 is not null && oWebView2.CoreWebView2 is not null)
                {
                    oWebView2.CoreWebView2.NavigateToString(strContent);
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }

        }

        private void CheckHttpsUrlColor(string address)
        {
            try
            {
                SetControlForeColor(this.cmbUrl, Color.Black);

                if (address.ToLower().StartsWith("https://"))
                {
                    SetControlForeColor(this.cmbUrl, Color.DarkGreen);
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        /// <summary>
        /// Last address passed to Navigate. NavigationCompleted uses it for the first coloring and
        /// in its failure messages.
        /// </summary>
        private string strCurLoadUrl = "";
        public void Navigate(string address)
        {
            try
            {
                if (address == null)
                {
                    address = "";
                }
                address = address.Trim();

                if (address != "" && (!address.StartsWith("https://") && !address.StartsWith("http://")))
                {
                    address = "https://" + address;
                }

                if (cmbUrl != null)
                {
                    SetControlText(cmbUrl, address);
                }

                strCurLoadUrl = address;

                if (oWebView2 is not null)
                {
                    // The browser is only touched on its own UI thread, and both branches apply
                    // the same rules.
                    if (oWebView2.InvokeRequired)
                    {
                        // Nếu cần InvokeRequired, gọi Invoke để đảm bảo thao tác UI được thực hiện trên thread chính
                        oWebView2.Invoke(new Action(() =>
                        {
                            // Before the core exists, the address is given to Source, which
                            // WebView2 loads once it is ready. The check below then skips Navigate
                            // because the core is still null.
                            if (address != "" && oWebView2.CoreWebView2 == null)
                            {
                                oWebView2.Source = new Uri(address);
                            }

                            if (address != "" && oWebView2 != null && oWebView2.CoreWebView2 != null)
                            {
                                oWebView2.CoreWebView2.Navigate(address);
                            }
                        }));
                    }
                    else
                    {
                        // Nếu không cần InvokeRequired, thực hiện trực tiếp
                        if (address != "" && oWebView2.CoreWebView2 == null)
                        {
                            oWebView2.Source = new Uri(address);
                        }

                        if (address != "" && oWebView2 != null && oWebView2.CoreWebView2 != null)
                        {
                            oWebView2.CoreWebView2.Navigate(address);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }

        /// <summary>
        /// Wired in the designer to both the ItemClicked and the Click events of the top tool
        /// strip. It only raises ObjClick; each button's own Click handler carries out the command.
        /// </summary>
        private void toolStrip1_ItemClicked(object sender, EventArgs e)
        {
            try
            {
                if (ObjClick != null)
                {
                    ObjClick();
                }
            }
            catch (Exception ex)
            {
                DetectErrorMsg(MethodBase.GetCurrentMethod().ToString(), ex.Message.ToString(), ex);
            }
        }
        #endregion
    }
}
