/*
 * Hosts the sign-in page in a borderless, topmost dialog and captures the authorization result
 * from navigation. On load it opens the URL from Client.GetAuthorizationUrl, and every later
 * navigation is inspected before it happens. A code in the query closes the dialog with OK, while
 * an error parameter or a failed navigation stores an exception and closes it with Cancel.
 * Client.Authorize then reads AccessCode and Exception after ShowDialog returns. The wait cursor
 * is raised on construction, navigation and closing, and cleared when a page finishes loading.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Web;
using System.Windows.Forms;
using Sage.PaymentCenter.OAuth.ExtendedBrowser;
using Sage.PaymentCenter.OAuth.Native;

namespace Sage.PaymentCenter.OAuth
{
    public class LoginForm : Form
    {
        /// <summary>
        /// Needed on load, to build the authorization URL.
        /// </summary>
        private readonly Client _client;

        private IContainer components;
        private Panel Header;
        private Label Caption;
        private Button CloseButton;
        private Browser _browser;

        /// <summary>
        /// Refreshed each time CreateParams is read, and consulted in WndProc to decide whether to
        /// extend the frame.
        /// </summary>
        private bool _isAeroEnabled;

        private static bool CheckAeroEnabled()
        {
            // Only Windows 6 and later has desktop composition. The native call returns 0 on
            // success.
            if (Environment.OSVersion.Platform != PlatformID.Win32NT || Environment.OSVersion.Version.Major < 6)
            {
                return false;
            }
            int enabled = 0;
            return ((NativeMethods.DwmIsCompositionEnabled(ref enabled) == 0) && (enabled != 0));
        }

        private static string UrlDecode(string value)
        {
            return !string.IsNullOrEmpty(value) ? HttpUtility.UrlDecode(value) : value;
        }

        /// <summary>
        /// Records the error for Client.Authorize to rethrow, cancels the pending navigation and
        /// closes the modal dialog with Cancel; the finally still sets Cancel if the earlier steps
        /// throw.
        /// </summary>
        private void OnError(Exception error, CancelEventArgs e)
        {
            try
            {
                Exception = error;
                e.Cancel = true;
            }
            finally
            {
                DialogResult = DialogResult.Cancel;
            }
        }

        /// <summary>
        /// Lays out against the size set in the constructor, e.g. 560 by 640 puts the close button
        /// at x 530 and gives the browser 558 by 603 below the 36-pixel header, leaving a one-pixel
        /// border.
        /// </summary>
        private void OnFormLoad(object sender, EventArgs e)
        {
            BackColor = Client.ThemeColor;
            CloseButton.SetBounds(ClientSize.Width - 30, 6, 24, 24);
            _browser.SetBounds(1, 36, Width - 2, Height - 37);
            _browser.Navigate(_client.GetAuthorizationUrl(), false);
        }

        /// <summary>
        /// Raises the wait cursor while the dialog closes; Client.Authorize clears it after the
        /// token request.
        /// </summary>
        private void OnFormClosing(object sender, FormClosingEventArgs e)
        {
            WaitState.Show();
        }

        /// <summary>
        /// Draws an X inset 8 pixels from each edge, e.g. a 24-pixel button gets lines from (8,8)
        /// to (16,16) and from (8,16) to (16,8).
        /// </summary>
        private void DrawCloseButton(object sender, PaintEventArgs e)
        {
            var bounds = CloseButton.ClientRectangle;
            using (var pen = new Pen(Color.White, 2))
            {
                e.Graphics.DrawLine(pen, new Point(bounds.Left + 8, bounds.Top + 8), new Point((bounds.Right - 8), (bounds.Bottom - 8)));
                e.Graphics.DrawLine(pen, new Point(bounds.Left + 8, (bounds.Bottom - 8)), new Point((bounds.Right - 8), bounds.Top + 8));
            }
        }

        private void OnCloseClick(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
        }

        /// <summary>
        /// Wired to the mouse-down events of both Header and Caption; mouse capture is released
        /// before the message is sent to the form's handle.
        /// </summary>
        private void OnHeaderMouseDown(object sender, MouseEventArgs e)
        {
            NativeMethods.ReleaseCapture();
            NativeMethods.SendMessage(Handle, 0xA1, new IntPtr(2), IntPtr.Zero);
        }

        private void OnFormPaint(object sender, PaintEventArgs e)
        {
            ControlPaint.DrawBorder(e.Graphics, ClientRectangle, Color.FromArgb(200, 147, 147, 147), ButtonBorderStyle.Solid);
        }

        /// <summary>
        /// Runs before each navigation: an error key in the query ends the dialog through OnError,
        /// a code cancels the navigation and closes with OK, and anything else loads normally while
        /// the wait cursor stays raised until DocumentComplete.
        /// </summary>
        private void OnBeforeNavigate2(object sender, BeforeNavigate2EventArgs e)
        {
            var url = e.Url as string ?? string.Empty;
            if (string.IsNullOrEmpty(url))
            {
                return;
            }
            WaitState.Show();
            var uri = new Uri(url);
            try
            {
                // AccessCode is set before the error check, so an error redirect may leave it
                // filled, but the Cancel result makes Client.Authorize ignore it.
                AccessCode = HttpUtility.ParseQueryString(uri.Query).Get(Constants.CodeValue);
                var error = HttpUtility.ParseQueryString(uri.Query).Get(Constants.ErrorKey);
                var errorText = HttpUtility.ParseQueryString(uri.Query).Get(Constants.ErrorDescriptionKey);
                if (!string.IsNullOrEmpty(error))
                {
                    OnError(new ApplicationException(errorText), e);
                    return;
                }
                if (string.IsNullOrEmpty(AccessCode))
                {
                    return;
                }
                e.Cancel = true;
                // Setting DialogResult on a modal form closes it and makes ShowDialog return OK.
                DialogResult = DialogResult.OK;
            }
            catch
            {
                // Ignore exceptions looking for access code.
            }
        }

        /// <summary>
        /// Any failed navigation, e.g. status 500, ends the dialog with an HttpException carrying
        /// that code.
        /// </summary>
        private void OnNavigateError(object sender, NavigateErrorEventArgs e)
        {
            var code = (int)e.StatusCode;
            OnError(new HttpException(code, string.Format(Constants.NavError, code)), e);
        }

        /// <summary>
        /// Clears every outstanding wait-cursor request at once, including the one from the
        /// constructor and those from each navigation.
        /// </summary>
        private static void OnDocumentComplete(object sender, DocumentCompleteEventArgs e)
        {
            WaitState.HideFinal();
        }

        /// <summary>
        /// Script errors, drag-drop and the context menu are turned off; the three events wired
        /// here decide the whole sign-in outcome.
        /// </summary>
        private void InitializeBrowser()
        {
            _browser = new Browser
                {
                    Anchor = AnchorStyles.None,
                    Location = new Point(30, 66),
                    Margin = new Padding(3, 4, 3, 4),
                    Name = "Browser",
                    AllowWebBrowserDrop = false,
                    ScriptErrorsSuppressed = true,
                    IsWebBrowserContextMenuEnabled = false,
                    ScrollBarsEnabled = false
                };
            _browser.BeforeNavigate2 += OnBeforeNavigate2;
            _browser.DocumentComplete += OnDocumentComplete;
            _browser.NavigateError += OnNavigateError;
            Controls.Add(_browser);
        }

        /// <summary>
        /// Only when desktop composition was found enabled, this message triggers the DWM attribute
        /// call and a one-pixel frame extension on every side before normal handling.
        /// </summary>
        protected override void WndProc(ref Message m)
        {
            if ((m.Msg == 0x85) && _isAeroEnabled)
            {
                var borders = new[] {2, 2, 2, 2};
                var borderMargins = new MARGINS {bottomHeight = 1, leftWidth = 1, rightWidth = 1, topHeight = 1};
                NativeMethods.DwmSetWindowAttribute(Handle, 2, ref borders[0], sizeof (int));
                NativeMethods.DwmExtendFrameIntoClientArea(Handle, ref borderMargins);
            }
            base.WndProc(ref m);
        }

        /// <summary>
        /// Width and Height override the 480 by 580 client size set in InitializeComponent, using
        /// the shared values from Client.
        /// </summary>
        public LoginForm(Client client)
        {
            if (client == null)
            {
                throw new ArgumentNullException("client");
            }
            _client = client;
            // Matched by DocumentComplete or by HideFinal in Client.Authorize.
            WaitState.Show();
            InitializeBrowser();
            InitializeComponent();
            Width = Client.Width;
            Height = Client.Height;
        }

        /// <summary>
        /// Read when the window handle is created, which refreshes _isAeroEnabled; the extra class
        /// style is added only when composition is off.
        /// </summary>
        protected override CreateParams CreateParams
        {
            get
            {
                _isAeroEnabled = CheckAeroEnabled();
                var parameters = base.CreateParams;
                if (!_isAeroEnabled)
                {
                    parameters.ClassStyle |= 0x20000;
                }
                return parameters;
            }
        }

        /// <summary>
        /// Null until a navigation carries a code; read by Client.Authorize after ShowDialog.
        /// </summary>
        public string AccessCode { get; private set; }
        /// <summary>
        /// Set only by OnError, from an error redirect or a failed navigation.
        /// </summary>
        public Exception Exception { get; private set; }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            // A constructor refused (no client) leaves no browser for the finalizer to release.
            if (_browser != null)
            {
                _browser.BeforeNavigate2 -= OnBeforeNavigate2;
                _browser.DocumentComplete -= OnDocumentComplete;
                _browser.NavigateError -= OnNavigateError;
                _browser.Dispose();
                _browser = null;
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            Header = new System.Windows.Forms.Panel();
            CloseButton = new System.Windows.Forms.Button();
            Caption = new System.Windows.Forms.Label();
            Header.SuspendLayout();
            SuspendLayout();
            //
            // Header
            //
            Header.Controls.Add(CloseButton);
            Header.Controls.Add(Caption);
            Header.Dock = System.Windows.Forms.DockStyle.Top;
            Header.Location = new System.Drawing.Point(1, 1);
            Header.Name = "Header";
            Header.Size = new System.Drawing.Size(478, 36);
            Header.TabIndex = 1;
            Header.MouseDown += OnHeaderMouseDown;
            //
            // CloseButton
            //
            CloseButton.FlatAppearance.BorderSize = 0;
            CloseButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            CloseButton.Font = new System.Drawing.Font("Courier New", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte) (0)));
            CloseButton.Location = new System.Drawing.Point(452, 6);
            CloseButton.Name = "CloseButton";
            CloseButton.Size = new System.Drawing.Size(24, 24);
            CloseButton.TabIndex = 1;
            CloseButton.UseVisualStyleBackColor = true;
            CloseButton.Click += OnCloseClick;
            CloseButton.Paint += DrawCloseButton;
            //
            // Caption
            //
            Caption.Font = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte) (0)));
            Caption.ForeColor = System.Drawing.Color.White;
            Caption.Location = new System.Drawing.Point(12, 0);
            Caption.Name = "Caption";
            Caption.Size = new System.Drawing.Size(215, 36);
            Caption.TabIndex = 0;
            Caption.Text = "Sage Payment Center";
            Caption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            Caption.MouseDown += OnHeaderMouseDown;
            //
            // Form
            //
            AutoScaleDimensions = new System.Drawing.SizeF(7F, 17F);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            ClientSize = new System.Drawing.Size(480, 580);
            Controls.Add(Header);
            Font = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte) (0)));
            ForeColor = System.Drawing.Color.White;
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "LoginForm";
            Padding = new System.Windows.Forms.Padding(1);
            ShowIcon = false;
            ShowInTaskbar = false;
            StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            Text = "Sage Payment Center";
            TopMost = true;
            FormClosing += OnFormClosing;
            Load += OnFormLoad;
            Paint += OnFormPaint;
            Header.ResumeLayout(false);
            ResumeLayout(false);
        }
    }
}
