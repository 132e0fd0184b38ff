using System;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Security.Permissions;
using Sage.BankingCloud.Client.Interfaces;

namespace Lorvovia.BankingCloud.Common
{
    /// <summary>
    /// Host object exposed to the browser script
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual), ComVisible(true), PermissionSet(SecurityAction.Demand, Name = "FullTrust")]
    public class WebViewBrowserResponseCallback
    {
        /// <summary>
        /// The page's message value is compared to this without regard to case.
        /// </summary>
        private const string AccountAdded = "AccountAdded";
        private const string AccountContinue = "Continue";
        private const string ParentBrowser = "ParentBrowser";
        /// <summary>
        /// Passed as the status for every AccountAdded message, whatever accountStatus the page
        /// sent.
        /// </summary>
        private const string StatusActive = "Active";

        private readonly Sage.BankingCloud.Common.UI.BrowserResponseCallback _responseCallback;
        private readonly Sage.BankingCloud.Common.UI.BrowserForm _form;
        private readonly ILogger _logger;

        /// <summary>
        /// The wrapped callback must expose a non-public ParentBrowser property; otherwise the
        /// constructor throws before the object is usable.
        /// </summary>
        public WebViewBrowserResponseCallback(Sage.BankingCloud.Common.UI.BrowserResponseCallback responseCallback, ILogger logger = null)
        {
            _responseCallback = responseCallback ?? throw new ArgumentNullException(nameof(responseCallback));
            _logger = logger;

            // ParentBrowser is read through reflection because it isn't public; if it is missing,
            // GetValue is called on null and throws.
            var fieldInfo = responseCallback.GetType().GetProperty(ParentBrowser, BindingFlags.NonPublic | BindingFlags.Instance);
            _form = fieldInfo.GetValue(_responseCallback) as Sage.BankingCloud.Common.UI.BrowserForm;
        }

        public void addBankAccount(object response)
        {
            // WebView2 js call back can only expect an object but not a string
            //
            // The following is the format of the returned object
            //
            // Bank Feed sends the following form of messages to the host (us)
            // 
            // {
            //     "message": "AccountAdded",
            //     "data": {
            //         "accountStatus": "active",
            //         "acccountId": "0123456987654"
            //     }
            // }

            // Continue caller message
            //
            // {
            //     "message": "Continue",
            //     "data": {
            //         "accountStatus": "authRequired",
            //         "acccountId": "0123456987654"
            //     }
            // }

            // In case a string is passed in as a response, something
            // has gone wrong but we'll ignore it for now
            if (response is string)
            {
                return;
            }

            try
            {
                // The page passes a script object, so its members are read late-bound through the
                // dispatch wrapper.
                var responseData = DispatchHelper.GetDispatch(response);
                using (responseData)
                {
                    // If the page omits message, this is null and the Equals call below throws
                    // into the catch.
                    var message = responseData.message as string;
                    var data = responseData.data;

                    using (data)
                    {
                        // Accounts added
                        if (message.Equals(AccountAdded, StringComparison.OrdinalIgnoreCase))
                        {
                            // The property name acccountId has three c's to match what the page
                            // sends; spelling it correctly would read nothing.
                            var accountId = data.acccountId as string;
                            // Add only notifies; the window stays open so the page can keep going.
                            _form.CrudManager.NotifyAddUpdateBankAccount(accountId, StatusActive);
                        }
                        // When returning from MFA workflow
                        else if (message.Equals(AccountContinue, StringComparison.OrdinalIgnoreCase))
                        {
                            var accountId = data.acccountId as string;
                            var accountStatus = data.accountStatus as string;
                            _form.CrudManager.NotifyAddUpdateBankAccount(accountId, accountStatus);

                            // Only the Continue message closes the window, after the status has
                            // been passed on.
                            _responseCallback.closeWindow();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The logger is optional, so a missing one must not turn one failure into a second
                // exception.
                if (_logger != null)
                {
                    _logger.Error(ex.ToString());
                }

                // Every failure, including an unknown page shape, is reported to the form through
                // this flag and not rethrown into script.
                _form.Error = true;
            }
        }

        public void closeWindow()
        {
            _responseCallback.closeWindow();
        }
    }
}
