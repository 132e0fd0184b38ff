// Stands in for the bank-feed service's common library: the window that shows the service's setup pages in the host's browser.
using System;
using System.Net;
using System.Windows.Forms;
using Sage.BankingCloud.Client.Interfaces;
using Sage.BankingCloud.Common.BusinessLogic;

namespace Sage.BankingCloud.Common.UI
{
    public interface IBrowser
    {
        void Initialize(Uri url);
        void NavigateTo(Uri url);
        void SetupJScriptObject(BrowserResponseCallback responseCallback);
        Control BrowserControl { get; }
    }

    public class BrowserForm : Form
    {
        public BrowserForm(DefaultAppInfo appInfo, DefaultBankCloudCrudManager crudManager, Uri page)
        {
            CrudManager = crudManager;
            Text = appInfo.ProductName;
            Icon = appInfo.AppIcon;
            Width = 900;
            Height = 700;
            var browser = appInfo.CustomBrowser;
            browser.Initialize(page);
            browser.BrowserControl.Dock = DockStyle.Fill;
            Controls.Add(browser.BrowserControl);
            browser.SetupJScriptObject(new BrowserResponseCallback(this));
            browser.NavigateTo(page);
        }

        public DefaultBankCloudCrudManager CrudManager { get; }
        public bool Error { get; set; }
    }

    /// <summary>What the page calls back on when it is done.</summary>
    public class BrowserResponseCallback
    {
        public BrowserResponseCallback(BrowserForm parent)
        {
            ParentBrowser = parent;
        }

        internal BrowserForm ParentBrowser { get; }

        public void closeWindow()
        {
            ParentBrowser.DialogResult = DialogResult.OK;
            ParentBrowser.Close();
        }
    }
}

namespace Sage.BankingCloud.Common.UI.SetupAccount
{
    public static class SetupAccount
    {
        private static HttpStatusCode ShowPage(DefaultAppInfo appInfo, DefaultBankCloudCrudManager crudManager, string page)
        {
            using (var form = new BrowserForm(appInfo, crudManager, new Uri(appInfo.WebUIEndpoint.TrimEnd('/') + page)))
            {
                var result = form.ShowDialog(Control.FromHandle(appInfo.AppWindow));
                if (form.Error)
                {
                    return HttpStatusCode.BadRequest;
                }
                return result == DialogResult.OK ? HttpStatusCode.OK : HttpStatusCode.NoContent;
            }
        }

        public static HttpStatusCode ShowWizard(DefaultAppInfo appInfo, DefaultBankCloudCrudManager crudManager)
            => ShowPage(appInfo, crudManager, "/setup?user=" + Uri.EscapeDataString(crudManager.ProductBankCloudDetails.AdminUserID ?? string.Empty));

        public static HttpStatusCode IndirectReAuth(DefaultAppInfo appInfo, DefaultBankCloudCrudManager crudManager, bool fromCloudLaunch)
            => ShowPage(appInfo, crudManager, "/reauth?bankAccountId=" + Uri.EscapeDataString(crudManager.ProductBankCloudDetails.BankAccountID ?? string.Empty));

        public static bool ManualSigningKeyRefresh(DefaultAppInfo appInfo, DefaultBankCloudCrudManager crudManager, string incorrectEmailMessage, string adminUserId, IKeyStorage signingKey)
        {
            var result = ShowPage(appInfo, crudManager, "/signingkey?user=" + Uri.EscapeDataString(adminUserId ?? string.Empty));
            if (result == HttpStatusCode.BadRequest)
            {
                MessageBox.Show(incorrectEmailMessage, appInfo.ProductName);
            }
            return result == HttpStatusCode.OK;
        }
    }
}
