using global::Microsoft.VisualBasic;
using global::Microsoft.VisualBasic.CompilerServices;
using global::System;
using global::System.ComponentModel;
using global::System.Diagnostics;
using global::System.Drawing;
using global::System.Runtime.CompilerServices;
using global::System.Security.Permissions;
using global::System.Threading;
using global::System.Timers;
using global::System.Windows.Forms;
namespace TorneRel.Windows.Forms.eInvestorChanel
{
    [DesignerGenerated()]
    [PermissionSet(SecurityAction.Demand, Name = "FullTrust")]
    public class wceInvestorchanel : UserControl
    {

        public delegate void ActivatedEventHandler();

        private ActivatedEventHandler ActivatedEvent;

        public event ActivatedEventHandler Activated
        {
            add
            {
                ActivatedEventHandler ActivatedEvent = this.ActivatedEvent;
                ActivatedEventHandler expected;
                do
                {
                    expected = ActivatedEvent;
                    ActivatedEventHandler updated = (ActivatedEventHandler)Delegate.Combine(expected, value);
                    ActivatedEvent = Interlocked.CompareExchange(ref this.ActivatedEvent, updated, expected);
                }
                while (ActivatedEvent != expected);
            }
            remove
            {
                ActivatedEventHandler ActivatedEvent = this.ActivatedEvent;
                ActivatedEventHandler expected;
                do
                {
                    expected = ActivatedEvent;
                    ActivatedEventHandler updated = (ActivatedEventHandler)Delegate.Remove(expected, value);
                    ActivatedEvent = Interlocked.CompareExchange(ref this.ActivatedEvent, updated, expected);
                }
                while (ActivatedEvent != expected);
            }
        }

        public delegate void ItemChangedEventHandler(string Url, string Title);

        private ItemChangedEventHandler ItemChangedEvent;

        public event ItemChangedEventHandler ItemChanged
        {
            add
            {
                ItemChangedEventHandler ItemChangedEvent = this.ItemChangedEvent;
                ItemChangedEventHandler expected;
                do
                {
                    expected = ItemChangedEvent;
                    ItemChangedEventHandler updated = (ItemChangedEventHandler)Delegate.Combine(expected, value);
                    ItemChangedEvent = Interlocked.CompareExchange(ref this.ItemChangedEvent, updated, expected);
                }
                while (ItemChangedEvent != expected);
            }
            remove
            {
                ItemChangedEventHandler ItemChangedEvent = this.ItemChangedEvent;
                ItemChangedEventHandler expected;
                do
                {
                    expected = ItemChangedEvent;
                    ItemChangedEventHandler updated = (ItemChangedEventHandler)Delegate.Remove(expected, value);
                    ItemChangedEvent = Interlocked.CompareExchange(ref this.ItemChangedEvent, updated, expected);
                }
                while (ItemChangedEvent != expected);
            }
        }

        public delegate void TitleDocChangedEventHandler(string Str);

        private TitleDocChangedEventHandler TitleDocChangedEvent;

        public event TitleDocChangedEventHandler TitleDocChanged
        {
            add
            {
                TitleDocChangedEventHandler TitleDocChangedEvent = this.TitleDocChangedEvent;
                TitleDocChangedEventHandler expected;
                do
                {
                    expected = TitleDocChangedEvent;
                    TitleDocChangedEventHandler updated = (TitleDocChangedEventHandler)Delegate.Combine(expected, value);
                    TitleDocChangedEvent = Interlocked.CompareExchange(ref this.TitleDocChangedEvent, updated, expected);
                }
                while (TitleDocChangedEvent != expected);
            }
            remove
            {
                TitleDocChangedEventHandler TitleDocChangedEvent = this.TitleDocChangedEvent;
                TitleDocChangedEventHandler expected;
                do
                {
                    expected = TitleDocChangedEvent;
                    TitleDocChangedEventHandler updated = (TitleDocChangedEventHandler)Delegate.Remove(expected, value);
                    TitleDocChangedEvent = Interlocked.CompareExchange(ref this.TitleDocChangedEvent, updated, expected);
                }
                while (TitleDocChangedEvent != expected);
            }
        }

        public delegate void SendErrorMsgEventHandler(string SubName, string ErrorMsg);

        private SendErrorMsgEventHandler SendErrorMsgEvent;

        public event SendErrorMsgEventHandler SendErrorMsg
        {
            add
            {
                SendErrorMsgEventHandler SendErrorMsgEvent = this.SendErrorMsgEvent;
                SendErrorMsgEventHandler expected;
                do
                {
                    expected = SendErrorMsgEvent;
                    SendErrorMsgEventHandler updated = (SendErrorMsgEventHandler)Delegate.Combine(expected, value);
                    SendErrorMsgEvent = Interlocked.CompareExchange(ref this.SendErrorMsgEvent, updated, expected);
                }
                while (SendErrorMsgEvent != expected);
            }
            remove
            {
                SendErrorMsgEventHandler SendErrorMsgEvent = this.SendErrorMsgEvent;
                SendErrorMsgEventHandler expected;
                do
                {
                    expected = SendErrorMsgEvent;
                    SendErrorMsgEventHandler updated = (SendErrorMsgEventHandler)Delegate.Remove(expected, value);
                    SendErrorMsgEvent = Interlocked.CompareExchange(ref this.SendErrorMsgEvent, updated, expected);
                }
                while (SendErrorMsgEvent != expected);
            }
        }

        public delegate void NewWindowEventHandler(string strUrl, string strUrlContext);

        private NewWindowEventHandler NewWindowEvent;

        public event NewWindowEventHandler NewWindow
        {
            add
            {
                NewWindowEventHandler NewWindowEvent = this.NewWindowEvent;
                NewWindowEventHandler expected;
                do
                {
                    expected = NewWindowEvent;
                    NewWindowEventHandler updated = (NewWindowEventHandler)Delegate.Combine(expected, value);
                    NewWindowEvent = Interlocked.CompareExchange(ref this.NewWindowEvent, updated, expected);
                }
                while (NewWindowEvent != expected);
            }
            remove
            {
                NewWindowEventHandler NewWindowEvent = this.NewWindowEvent;
                NewWindowEventHandler expected;
                do
                {
                    expected = NewWindowEvent;
                    NewWindowEventHandler updated = (NewWindowEventHandler)Delegate.Remove(expected, value);
                    NewWindowEvent = Interlocked.CompareExchange(ref this.NewWindowEvent, updated, expected);
                }
                while (NewWindowEvent != expected);
            }
        }

        public string FontName
        {
            get
            {
                return this.strFontName;
            }
            set
            {
                this.strFontName = value;
            }
        }

        public int FontSize
        {
            get
            {
                return this.intFontSize;
            }
            set
            {
                this.intFontSize = value;
            }
        }

        public string Url
        {
            get
            {
                return this.strUrl;
            }
            set
            {
                this.strUrl = value;
            }
        }

        public void LoadControl()
        {
            try
            {
                if (!this.bLoaded)
                {
                    if (Operators.CompareString(Url, "", TextCompare: false) == 0)
                    {
                        this.lblInfo.Visible = true;
                    }
                    this.SetPositionInfo();
                    this.AddEventClick();
                    this.tmTimer.Start();
                    this.WebBrowser1.Focus();
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                SendErrorMsgEventHandler sendErrorMsgEvent = this.SendErrorMsgEvent;
                if (sendErrorMsgEvent != null)
                {
                    sendErrorMsgEvent("Sub LoadControl", ex.Message);
                }
                ProjectData.ClearProjectError();
            }
            finally
            {
                this.bLoaded = true;
            }
        }

        private void WebBrowser1_NavigatingExtended(object sender, clsWebBrowserNavigator e)
        {
            try
            {
                if (sender != null && ((WebBrowser)sender).Document != null && ((WebBrowser)sender).Document.Window != null)
                {
                    ((WebBrowser)sender).Document.Window.Error += this.Script_Error;
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                SendErrorMsgEventHandler sendErrorMsgEvent = this.SendErrorMsgEvent;
                if (sendErrorMsgEvent != null)
                {
                    sendErrorMsgEvent("Sub WebBrowser1_NavigatingExtended", ex.Message);
                }
                ProjectData.ClearProjectError();
            }
        }

        private void webBrowser1_NewWindowExtended(object sender, clsWebBrowserNewWindow e)
        {
            try
            {
                e.Cancel = true;
                NewWindowEventHandler newWindowEvent = this.NewWindowEvent;
                if (newWindowEvent != null)
                {
                    newWindowEvent(e.Url, e.UrlContext);
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                SendErrorMsgEventHandler sendErrorMsgEvent = this.SendErrorMsgEvent;
                if (sendErrorMsgEvent != null)
                {
                    sendErrorMsgEvent("Sub webBrowser1_NewWindowExtended", ex.Message);
                }
                ProjectData.ClearProjectError();
            }
        }

        private void webBrowser1_StatusTextChanged(object sender, EventArgs e)
        {
            try
            {
                this.toolStripStatusLabel1.Text = this.WebBrowser1.StatusText;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                SendErrorMsgEventHandler sendErrorMsgEvent = this.SendErrorMsgEvent;
                if (sendErrorMsgEvent != null)
                {
                    sendErrorMsgEvent("Sub webBrowser1_StatusTextChanged", ex.Message);
                }
                ProjectData.ClearProjectError();
            }
        }

        private void webBrowser1_DocumentTitleChanged(object sender, EventArgs e)
        {
            try
            {
                TitleDocChangedEventHandler titleDocChangedEvent = this.TitleDocChangedEvent;
                if (titleDocChangedEvent != null)
                {
                    titleDocChangedEvent(this.WebBrowser1.DocumentTitle);
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                SendErrorMsgEventHandler sendErrorMsgEvent = this.SendErrorMsgEvent;
                if (sendErrorMsgEvent != null)
                {
                    sendErrorMsgEvent("Sub webBrowser1_DocumentTitleChanged", ex.Message);
                }
                ProjectData.ClearProjectError();
            }
        }

        private void webBrowser1_ProgressChanged(object sender, WebBrowserProgressChangedEventArgs e)
        {
            try
            {
                if (sender != null && ((WebBrowser)sender).Document != null && ((WebBrowser)sender).Document.Window != null)
                {
                    ((WebBrowser)sender).Document.Window.Error += this.Script_Error;
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                SendErrorMsgEventHandler sendErrorMsgEvent = this.SendErrorMsgEvent;
                if (sendErrorMsgEvent != null)
                {
                    sendErrorMsgEvent("Sub webBrowser1_ProgressChanged", ex.Message);
                }
                ProjectData.ClearProjectError();
            }
        }

        private void statusStrip1_ItemClicked(object sender, EventArgs e)
        {
            try
            {
                ActivatedEventHandler activatedEvent = this.ActivatedEvent;
                if (activatedEvent != null)
                {
                    activatedEvent();
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                SendErrorMsgEventHandler sendErrorMsgEvent = this.SendErrorMsgEvent;
                if (sendErrorMsgEvent != null)
                {
                    sendErrorMsgEvent("Sub statusStrip1_ItemClicked", ex.Message);
                }
                ProjectData.ClearProjectError();
            }
        }

        private void DocumentClicked(object sender, HtmlElementEventArgs e)
        {
            try
            {
                ActivatedEventHandler activatedEvent = this.ActivatedEvent;
                if (activatedEvent != null)
                {
                    activatedEvent();
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                SendErrorMsgEventHandler sendErrorMsgEvent = this.SendErrorMsgEvent;
                if (sendErrorMsgEvent != null)
                {
                    sendErrorMsgEvent("Sub DocumentClicked", ex.Message);
                }
                ProjectData.ClearProjectError();
            }
        }

        public void AddEventClick()
        {
            try
            {
                if (this.WebBrowser1 != null && this.WebBrowser1.Document != null)
                {
                    this.WebBrowser1.Document.Click += this.DocumentClicked;
                    if (this.WebBrowser1.Document.Body != null)
                    {
                        this.WebBrowser1.Document.Body.Click += this.DocumentClicked;
                        this.WebBrowser1.Document.Body.MouseUp += this.DocumentClicked;
                        this.WebBrowser1.Document.Body.MouseDown += this.DocumentClicked;
                        this.WebBrowser1.Document.Body.GotFocus += this.DocumentClicked;
                        this.WebBrowser1.Document.Body.Focusing += this.DocumentClicked;
                    }
                    this.WebBrowser1.Document.ContextMenuShowing += this.DocumentClicked;
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                SendErrorMsgEventHandler sendErrorMsgEvent = this.SendErrorMsgEvent;
                if (sendErrorMsgEvent != null)
                {
                    sendErrorMsgEvent("Sub AddEventClick", ex.Message);
                }
                ProjectData.ClearProjectError();
            }
        }

        public void StopWebBrowser()
        {
            try
            {
                if (this.bLoaded)
                {
                    this.WebBrowser1.Navigate("");
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                SendErrorMsgEventHandler sendErrorMsgEvent = this.SendErrorMsgEvent;
                if (sendErrorMsgEvent != null)
                {
                    sendErrorMsgEvent("Sub StopWebBrowser", ex.Message);
                }
                ProjectData.ClearProjectError();
            }
        }

        public void LoadWebBrowser()
        {
            try
            {
                if (this.bLoaded)
                {
                    this.Navigate();
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                SendErrorMsgEventHandler sendErrorMsgEvent = this.SendErrorMsgEvent;
                if (sendErrorMsgEvent != null)
                {
                    sendErrorMsgEvent("Sub LoadWebBrowser", ex.Message);
                }
                ProjectData.ClearProjectError();
            }
        }

        public void Navigate()
        {
            try
            {
                if (!string.IsNullOrEmpty(this.strUrl))
                {
                    if (!this.strUrl.Equals("about:blank"))
                    {
                        if (Operators.CompareString(this.strUrl.Substring(1, 2), ":\\", TextCompare: false) != 0 && !this.strUrl.StartsWith("http://") && !this.strUrl.StartsWith("https://"))
                        {
                            this.strUrl = "http://" + this.strUrl;
                        }
                        this.WebBrowser1.ScriptErrorsSuppressed = false;
                        this.WebBrowser1.Navigate(this.strUrl);
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                SendErrorMsgEventHandler sendErrorMsgEvent = this.SendErrorMsgEvent;
                if (sendErrorMsgEvent != null)
                {
                    sendErrorMsgEvent("Sub Navigate", ex.Message);
                }
                ProjectData.ClearProjectError();
            }
        }

        private void Script_Error(object sender, HtmlElementErrorEventArgs e)
        {
            e.Handled = true;
        }

        private void webBrowser1_Navigated(object sender, WebBrowserNavigatedEventArgs e)
        {
            try
            {
                ((WebBrowser)sender).Document.Window.Error += this.Script_Error;
            }
            catch (UriFormatException ex)
            {
                ProjectData.SetProjectError(ex);
                SendErrorMsgEventHandler sendErrorMsgEvent = this.SendErrorMsgEvent;
                if (sendErrorMsgEvent != null)
                {
                    sendErrorMsgEvent("Sub webBrowser1_Navigated", ex.Message);
                }
                ProjectData.ClearProjectError();
            }
        }

        private void WebBrowser1_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            try
            {
                ItemChangedEventHandler itemChangedEvent = this.ItemChangedEvent;
                if (itemChangedEvent != null)
                {
                    itemChangedEvent(this.WebBrowser1.Url.LocalPath, this.WebBrowser1.Document.Title);
                }
                this.WebBrowser1.ScriptErrorsSuppressed = true;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                SendErrorMsgEventHandler sendErrorMsgEvent = this.SendErrorMsgEvent;
                if (sendErrorMsgEvent != null)
                {
                    sendErrorMsgEvent("Sub WebBrowser1_DocumentCompleted", ex.Message);
                }
                ProjectData.ClearProjectError();
            }
        }

        private System.Timers.Timer tmTimer
        {
            get
            {
                return this._tmTimer;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                ElapsedEventHandler handler = tmTimer_Elapsed;
                System.Timers.Timer tmTimer = this._tmTimer;
                if (tmTimer != null)
                {
                    tmTimer.Elapsed -= handler;
                }
                this._tmTimer = value;
                tmTimer = this._tmTimer;
                if (tmTimer != null)
                {
                    tmTimer.Elapsed += handler;
                }
            }
        }

        private void wceInvestorchanel_Load(object sender, EventArgs e)
        {
        }

        private void tmTimer_Elapsed(object sender, ElapsedEventArgs e)
        {
            try
            {
                this.tmTimer.Stop();
                this.Navigate();
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                SendErrorMsgEventHandler sendErrorMsgEvent = this.SendErrorMsgEvent;
                if (sendErrorMsgEvent != null)
                {
                    sendErrorMsgEvent("Sub tmTimer_Elapsed", ex.Message);
                }
                ProjectData.ClearProjectError();
            }
            finally
            {
                this.tmTimer.Enabled = false;
                this.tmTimer.Stop();
            }
        }

        public wceInvestorchanel()
        {
            this.Load += this.wceInvestorchanel_Load;
            this.Resize += this.wceInvestorchanel_Resize;
            this.InitializeComponent();
            this.tmTimer = new System.Timers.Timer();
            this.tmTimer.Interval = 400.0;
            this.tmTimer.SynchronizingObject = this;
        }

        private void pnlTop_MouseDown(object sender, MouseEventArgs e)
        {
            try
            {
                ActivatedEventHandler activatedEvent = this.ActivatedEvent;
                if (activatedEvent != null)
                {
                    activatedEvent();
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                SendErrorMsgEventHandler sendErrorMsgEvent = this.SendErrorMsgEvent;
                if (sendErrorMsgEvent != null)
                {
                    sendErrorMsgEvent("Sub pnlTop_MouseDown", ex.Message);
                }
                ProjectData.ClearProjectError();
            }
        }

        private void SetPositionInfo()
        {
            try
            {
                this.lblInfo.Location = new Point((int)Math.Round(base.Width / 2.0 - this.lblInfo.Width / 2.0), (int)Math.Round(base.Height / 2.0 - this.lblInfo.Height / 2.0));
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                SendErrorMsgEventHandler sendErrorMsgEvent = this.SendErrorMsgEvent;
                if (sendErrorMsgEvent != null)
                {
                    sendErrorMsgEvent("Sub SetPositionInfo", ex.Message);
                }
                ProjectData.ClearProjectError();
            }
        }

        private void wceInvestorchanel_Resize(object sender, EventArgs e)
        {
            try
            {
                if (this.bLoaded)
                {
                    this.SetPositionInfo();
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                SendErrorMsgEventHandler sendErrorMsgEvent = this.SendErrorMsgEvent;
                if (sendErrorMsgEvent != null)
                {
                    sendErrorMsgEvent("Sub wceInvestorchanel_Resize", ex.Message);
                }
                ProjectData.ClearProjectError();
            }
        }

        private void btnRefresh_Click(object sender, EventArgs e)
        {
            ActivatedEventHandler activatedEvent = this.ActivatedEvent;
            if (activatedEvent != null)
            {
                activatedEvent();
            }
            if (this.bLoaded && Operators.CompareString(Url, "", TextCompare: false) != 0)
            {
                this.WebBrowser1.Refresh();
            }
        }

        private void btnHome_Click(object sender, EventArgs e)
        {
            ActivatedEventHandler activatedEvent = this.ActivatedEvent;
            if (activatedEvent != null)
            {
                activatedEvent();
            }
            if (this.bLoaded && Operators.CompareString(Url, "", TextCompare: false) != 0)
            {
                this.Navigate();
            }
        }

        public delegate void WantToCloseEventHandler();

        private string strUrl;

        private string strFontName;

        private int intFontSize;

        private bool bLoaded;

        private WantToCloseEventHandler WantToCloseEvent;

        public event WantToCloseEventHandler WantToClose
        {
            add
            {
                WantToCloseEventHandler WantToCloseEvent = this.WantToCloseEvent;
                WantToCloseEventHandler expected;
                do
                {
                    expected = WantToCloseEvent;
                    WantToCloseEventHandler updated = (WantToCloseEventHandler)Delegate.Combine(expected, value);
                    WantToCloseEvent = Interlocked.CompareExchange(ref this.WantToCloseEvent, updated, expected);
                }
                while (WantToCloseEvent != expected);
            }
            remove
            {
                WantToCloseEventHandler WantToCloseEvent = this.WantToCloseEvent;
                WantToCloseEventHandler expected;
                do
                {
                    expected = WantToCloseEvent;
                    WantToCloseEventHandler updated = (WantToCloseEventHandler)Delegate.Remove(expected, value);
                    WantToCloseEvent = Interlocked.CompareExchange(ref this.WantToCloseEvent, updated, expected);
                }
                while (WantToCloseEvent != expected);
            }
        }

        private void WebBrowser1_WBWantsToClose()
        {
            WantToCloseEventHandler wantToCloseEvent = this.WantToCloseEvent;
            if (wantToCloseEvent != null)
            {
                wantToCloseEvent();
            }
        }

        private System.Timers.Timer _tmTimer;

        private IContainer components;

        private StatusStrip _statusStrip1;

        private ToolStripStatusLabel _toolStripStatusLabel1;

        private Panel _Panel1;

        private Panel _pnlTop;

        private Label _lblTop;

        private Label _lblInfo;

        private Button _btnRefresh;

        private Button _btnHome;

        private clsExtendedWebBrowser _WebBrowser1;

        private Panel _Panel2;

        private Panel _Panel3;

        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && this.components != null)
                {
                    this.components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.statusStrip1 = new StatusStrip();
            this.toolStripStatusLabel1 = new ToolStripStatusLabel();
            this.Panel1 = new Panel();
            this.lblInfo = new Label();
            this.pnlTop = new Panel();
            this.btnHome = new Button();
            this.Panel2 = new Panel();
            this.btnRefresh = new Button();
            this.Panel3 = new Panel();
            this.lblTop = new Label();
            this.WebBrowser1 = new clsExtendedWebBrowser();
            this.statusStrip1.SuspendLayout();
            this.Panel1.SuspendLayout();
            this.pnlTop.SuspendLayout();
            this.SuspendLayout();
            // 
            // statusStrip1
            // 
            this.statusStrip1.Items.AddRange(new ToolStripItem[] { this.toolStripStatusLabel1 });
            this.statusStrip1.Location = new Point(0, 596);
            this.statusStrip1.Name = "statusStrip1";
            this.statusStrip1.Size = new Size(1070, 22);
            this.statusStrip1.TabIndex = 4;
            // 
            // toolStripStatusLabel1
            // 
            this.toolStripStatusLabel1.BackColor = Color.Transparent;
            this.toolStripStatusLabel1.ForeColor = SystemColors.ControlText;
            this.toolStripStatusLabel1.Name = "toolStripStatusLabel1";
            this.toolStripStatusLabel1.Size = new Size(0, 17);
            // 
            // Panel1
            // 
            this.Panel1.BorderStyle = BorderStyle.FixedSingle;
            this.Panel1.Controls.Add(this.WebBrowser1);
            this.Panel1.Dock = DockStyle.Fill;
            this.Panel1.Location = new Point(0, 25);
            this.Panel1.Name = "Panel1";
            this.Panel1.Size = new Size(1070, 571);
            this.Panel1.TabIndex = 6;
            // 
            // lblInfo
            // 
            this.lblInfo.AutoSize = true;
            this.lblInfo.BackColor = Color.White;
            this.lblInfo.Font = new Font("Arial", 9f, FontStyle.Bold, GraphicsUnit.Point, ((byte)(222)));
            this.lblInfo.ForeColor = Color.FromArgb(120, 184, 42);
            this.lblInfo.Location = new Point(853, 599);
            this.lblInfo.Name = "lblInfo";
            this.lblInfo.Size = new Size(199, 15);
            this.lblInfo.TabIndex = 6;
            this.lblInfo.Text = "efinanceThai TV Comming Soon !!!";
            this.lblInfo.Visible = false;
            // 
            // pnlTop
            // 
            this.pnlTop.BackColor = Color.FromArgb(120, 184, 42);
            this.pnlTop.Controls.Add(this.btnHome);
            this.pnlTop.Controls.Add(this.Panel2);
            this.pnlTop.Controls.Add(this.btnRefresh);
            this.pnlTop.Controls.Add(this.Panel3);
            this.pnlTop.Controls.Add(this.lblTop);
            this.pnlTop.Dock = DockStyle.Top;
            this.pnlTop.Location = new Point(0, 0);
            this.pnlTop.Name = "pnlTop";
            this.pnlTop.Size = new Size(1070, 25);
            this.pnlTop.TabIndex = 7;
            // 
            // btnHome
            // 
            this.btnHome.BackColor = SystemColors.Control;
            this.btnHome.Dock = DockStyle.Right;
            this.btnHome.Image = My.Resources.Resources.home003;
            this.btnHome.ImageAlign = ContentAlignment.MiddleLeft;
            this.btnHome.Location = new Point(1012, 0);
            this.btnHome.Name = "btnHome";
            this.btnHome.Size = new Size(26, 25);
            this.btnHome.TabIndex = 2;
            this.btnHome.UseVisualStyleBackColor = false;
            // 
            // Panel2
            // 
            this.Panel2.Dock = DockStyle.Right;
            this.Panel2.Location = new Point(1038, 0);
            this.Panel2.Name = "Panel2";
            this.Panel2.Size = new Size(3, 25);
            this.Panel2.TabIndex = 3;
            // 
            // btnRefresh
            // 
            this.btnRefresh.BackColor = SystemColors.Control;
            this.btnRefresh.Dock = DockStyle.Right;
            this.btnRefresh.Image = My.Resources.Resources.refresh003;
            this.btnRefresh.ImageAlign = ContentAlignment.MiddleLeft;
            this.btnRefresh.Location = new Point(1041, 0);
            this.btnRefresh.Name = "btnRefresh";
            this.btnRefresh.Size = new Size(26, 25);
            this.btnRefresh.TabIndex = 1;
            this.btnRefresh.UseVisualStyleBackColor = false;
            // 
            // Panel3
            // 
            this.Panel3.Dock = DockStyle.Right;
            this.Panel3.Location = new Point(1067, 0);
            this.Panel3.Name = "Panel3";
            this.Panel3.Size = new Size(3, 25);
            this.Panel3.TabIndex = 4;
            // 
            // lblTop
            // 
            this.lblTop.Dock = DockStyle.Left;
            this.lblTop.Font = new Font("Arial", 10f, FontStyle.Bold, GraphicsUnit.Point, ((byte)(222)));
            this.lblTop.ForeColor = Color.White;
            this.lblTop.Location = new Point(0, 0);
            this.lblTop.Name = "lblTop";
            this.lblTop.Size = new Size(276, 25);
            this.lblTop.TabIndex = 0;
            this.lblTop.Text = "   efinanceThai TV";
            this.lblTop.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // WebBrowser1
            // 
            this.WebBrowser1.Dock = DockStyle.Fill;
            this.WebBrowser1.Location = new Point(0, 0);
            this.WebBrowser1.MinimumSize = new Size(20, 20);
            this.WebBrowser1.Name = "WebBrowser1";
            this.WebBrowser1.Size = new Size(1068, 569);
            this.WebBrowser1.TabIndex = 0;
            // 
            // wceInvestorchanel
            // 
            this.AutoScaleDimensions = new SizeF(6f, 13f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.lblInfo);
            this.Controls.Add(this.Panel1);
            this.Controls.Add(this.pnlTop);
            this.Controls.Add(this.statusStrip1);
            this.Name = "wceInvestorchanel";
            this.Size = new Size(1070, 618);
            this.statusStrip1.ResumeLayout(false);
            this.statusStrip1.PerformLayout();
            this.Panel1.ResumeLayout(false);
            this.pnlTop.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private StatusStrip statusStrip1
        {
            get
            {
                return this._statusStrip1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = statusStrip1_ItemClicked;
                StatusStrip statusStrip1 = this._statusStrip1;
                if (statusStrip1 != null)
                {
                    statusStrip1.Click -= handler;
                }
                this._statusStrip1 = value;
                statusStrip1 = this._statusStrip1;
                if (statusStrip1 != null)
                {
                    statusStrip1.Click += handler;
                }
            }
        }

        private ToolStripStatusLabel toolStripStatusLabel1
        {
            get
            {
                return this._toolStripStatusLabel1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._toolStripStatusLabel1 = value;
            }
        }

        internal virtual Panel Panel1
        {
            get
            {
                return this._Panel1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._Panel1 = value;
            }
        }

        internal virtual Panel pnlTop
        {
            get
            {
                return this._pnlTop;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler handler = pnlTop_MouseDown;
                Panel pnlTop = this._pnlTop;
                if (pnlTop != null)
                {
                    pnlTop.MouseDown -= handler;
                }
                this._pnlTop = value;
                pnlTop = this._pnlTop;
                if (pnlTop != null)
                {
                    pnlTop.MouseDown += handler;
                }
            }
        }

        internal virtual Label lblTop
        {
            get
            {
                return this._lblTop;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler handler = pnlTop_MouseDown;
                Label lblTop = this._lblTop;
                if (lblTop != null)
                {
                    lblTop.MouseDown -= handler;
                }
                this._lblTop = value;
                lblTop = this._lblTop;
                if (lblTop != null)
                {
                    lblTop.MouseDown += handler;
                }
            }
        }

        internal virtual Label lblInfo
        {
            get
            {
                return this._lblInfo;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = statusStrip1_ItemClicked;
                Label lblInfo = this._lblInfo;
                if (lblInfo != null)
                {
                    lblInfo.Click -= handler;
                }
                this._lblInfo = value;
                lblInfo = this._lblInfo;
                if (lblInfo != null)
                {
                    lblInfo.Click += handler;
                }
            }
        }

        internal virtual Button btnRefresh
        {
            get
            {
                return this._btnRefresh;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = btnRefresh_Click;
                Button btnRefresh = this._btnRefresh;
                if (btnRefresh != null)
                {
                    btnRefresh.Click -= handler;
                }
                this._btnRefresh = value;
                btnRefresh = this._btnRefresh;
                if (btnRefresh != null)
                {
                    btnRefresh.Click += handler;
                }
            }
        }

        internal virtual Button btnHome
        {
            get
            {
                return this._btnHome;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = btnHome_Click;
                Button btnHome = this._btnHome;
                if (btnHome != null)
                {
                    btnHome.Click -= handler;
                }
                this._btnHome = value;
                btnHome = this._btnHome;
                if (btnHome != null)
                {
                    btnHome.Click += handler;
                }
            }
        }

        internal virtual clsExtendedWebBrowser WebBrowser1
        {
            get
            {
                return this._WebBrowser1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                clsExtendedWebBrowser.WebBrowserNavigatingExtendedEventHandler navigatingHandler = WebBrowser1_NavigatingExtended;
                clsExtendedWebBrowser.WebBrowserNewWindowExtendedEventHandler newWindowHandler = webBrowser1_NewWindowExtended;
                EventHandler statusTextHandler = webBrowser1_StatusTextChanged;
                EventHandler titleHandler = webBrowser1_DocumentTitleChanged;
                WebBrowserProgressChangedEventHandler progressHandler = webBrowser1_ProgressChanged;
                WebBrowserNavigatedEventHandler navigatedHandler = webBrowser1_Navigated;
                WebBrowserDocumentCompletedEventHandler completedHandler = WebBrowser1_DocumentCompleted;
                clsExtendedWebBrowser.WBWantsToCloseEventHandler closeHandler = WebBrowser1_WBWantsToClose;
                clsExtendedWebBrowser webBrowser = this._WebBrowser1;
                if (webBrowser != null)
                {
                    webBrowser.NavigatingExtended -= navigatingHandler;
                    webBrowser.NewWindowExtended -= newWindowHandler;
                    webBrowser.StatusTextChanged -= statusTextHandler;
                    webBrowser.DocumentTitleChanged -= titleHandler;
                    webBrowser.ProgressChanged -= progressHandler;
                    webBrowser.Navigated -= navigatedHandler;
                    webBrowser.DocumentCompleted -= completedHandler;
                    webBrowser.WBWantsToClose -= closeHandler;
                }
                this._WebBrowser1 = value;
                webBrowser = this._WebBrowser1;
                if (webBrowser != null)
                {
                    webBrowser.NavigatingExtended += navigatingHandler;
                    webBrowser.NewWindowExtended += newWindowHandler;
                    webBrowser.StatusTextChanged += statusTextHandler;
                    webBrowser.DocumentTitleChanged += titleHandler;
                    webBrowser.ProgressChanged += progressHandler;
                    webBrowser.Navigated += navigatedHandler;
                    webBrowser.DocumentCompleted += completedHandler;
                    webBrowser.WBWantsToClose += closeHandler;
                }
            }
        }

        internal virtual Panel Panel2
        {
            get
            {
                return this._Panel2;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._Panel2 = value;
            }
        }

        internal virtual Panel Panel3
        {
            get
            {
                return this._Panel3;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._Panel3 = value;
            }
        }
    }
}
