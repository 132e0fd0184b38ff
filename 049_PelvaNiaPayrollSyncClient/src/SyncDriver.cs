/*
 * Wraps an inner sync driver from SyncDriverFactory as a COM ISyncClient. Properties pass straight
 * through, proxy, cancel and result calls are forwarded with exceptions wrapped, and the inner
 * SyncSteps and UpdateStatus events are re-raised to COM sinks. GetCompanyInfo and Sync first
 * ensure a login token, opening the login form only when none is cached. If a call or its result
 * fails and the result XML carries the authentication-failure text, the token is dropped, the user
 * logs in again and the call is retried once. Sync clears the credentials on every exit, while
 * GetCompanyInfo keeps them once it reaches a success or a retry.
 */
using PelvaNia.Payroll.SyncClient.Interfaces;
using Sage.Sync.Meldevik;
using Sage.Sync.Meldevik.DataTypes;
using Sage.Sync.Meldevik.Interfaces;
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;

namespace PelvaNia.Payroll.SyncClient
{
    /// <summary>
    /// ClassInterfaceType.None exposes only ISyncClient to COM. ComSourceInterfaces lets COM
    /// clients sink the SyncSteps and UpdateStatus events, which are matched to ISyncClientEvents
    /// members by name. The ProgId is the name late-bound clients use to create this class.
    /// </summary>
    [
        ClassInterface(ClassInterfaceType.None),
        ComSourceInterfaces(typeof(ISyncClientEvents)),
        Guid("EEA1ABB6-C547-4B41-A0B9-43E6E3759BDD"),
        ProgId("PelvaNia.Payroll.SyncClient.SyncDriver.2")
    ]
    public sealed class SyncDriver : ISyncClient
    {

        public delegate void delegateSyncSteps(int lngSteps);
        public delegate void delegateUpdateStatus(int lngCurStep, int lngSyncType, string strStatus);

        /// <summary>
        /// Created once in the constructor; every forwarding member relies on it being non-null.
        /// </summary>
        private ISyncDriver _Meldevik_Snc_SyncDriver;
        private string _AuthenticationURL = string.Empty;

        private string _Email = string.Empty;
        /// <summary>
        /// Empty means not logged in; any other value lets AuthenticateInternal skip the login
        /// form.
        /// </summary>
        private string _SecurityToken = string.Empty;

        public SyncDriver()
        {
            // ServicePointManager is process-wide, so this limits every later connection in the
            // host process to TLS 1.2, not just this driver's.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;
            AuthenticationURL = string.Empty;
            ResetSecurity();

            _Meldevik_Snc_SyncDriver = SyncDriverFactory.Create();
            _Meldevik_Snc_SyncDriver.SyncSteps += new SyncStepsHandler(_Meldevik_Snc_SyncDriver_SyncSteps);
            _Meldevik_Snc_SyncDriver.UpdateStatus += new UpdateStatusHandler(_Meldevik_Snc_SyncDriver_UpdateStatus);
        }

        public event delegateSyncSteps SyncSteps;
        public event delegateUpdateStatus UpdateStatus;

        private void _Meldevik_Snc_SyncDriver_SyncSteps(int lngSteps)
        {
            if (SyncSteps != null)
            {
                SyncSteps(lngSteps);
            }
        }

        private void _Meldevik_Snc_SyncDriver_UpdateStatus(int lngCurStep, int lngSyncType, string strStatus)
        {
            if (UpdateStatus != null)
            {
                UpdateStatus(lngCurStep, lngSyncType, strStatus);
            }
        }

        /// <summary>
        /// Launch the authentication. Return TRUE if the user is authenticated
        /// properly or FALSE otherwise
        /// </summary>
        public bool Authenticate()
        {
            // Any failure, including an unset AuthenticationURL or a failed login, surfaces with
            // the authentication-failure text as its message and the cause as its inner exception.
            // A cancelled login returns false instead.
            try
            {
                return AuthenticateInternal();
            }
            catch (System.Exception exc)
            {
                throw new System.Exception(Constants.AUTHENTICATION_FAILURE, exc);
            }
        }

        public string URL
        {
            get
            {
                return _Meldevik_Snc_SyncDriver.URL;
            }
            set
            {
                _Meldevik_Snc_SyncDriver.URL = value;
            }
        }

        public int TimeOut
        {
            get
            {
                return _Meldevik_Snc_SyncDriver.TimeOut;
            }
            set
            {
                _Meldevik_Snc_SyncDriver.TimeOut = value;
            }
        }

        public bool UseProxy
        {
            get
            {
                return _Meldevik_Snc_SyncDriver.UseProxy;
            }
            set
            {
                _Meldevik_Snc_SyncDriver.UseProxy = value;
            }
        }

        /// <summary>
        /// Only stored here; AuthenticateInternal reads it whenever a login is needed, so set it
        /// before any call made without a cached token.
        /// </summary>
        public string AuthenticationURL
        {
            get
            {
                return _AuthenticationURL;
            }
            set
            {
                _AuthenticationURL = value;
            }
        }

        public void SetProxy(string strProxy, short Port, string strUser, string strPassword)
        {
            try
            {
                _Meldevik_Snc_SyncDriver.SetProxy(strProxy, Port, strUser, strPassword);
            }
            catch (Exception exc)
            {
                throw new Exception("Exception occurred while setting proxy settings.", exc);
            }
        }

        public void Cancel()
        {
            try
            {
                _Meldevik_Snc_SyncDriver.Cancel();
            }
            catch (Exception exc)
            {
                throw new Exception("Exception while attempting to cancel sync.", exc);
            }
        }

        public bool GetCompanyInfo(string strExternalCoId, string strDesktopProductId)
        {
            try
            {
                // False here means the user cancelled the login form; other login failures throw
                // and land in the catch below.
                if (AuthenticateInternal() == true)
                {
                    // Both the call and GetResult must report true; the && skips GetResult when
                    // the call itself returns false.
                    if (_Meldevik_Snc_SyncDriver.GetCompanyInfo(_Email, 
                                                            _SecurityToken, 
                                                            strExternalCoId, 
                                                            strDesktopProductId) == true &&
                        _Meldevik_Snc_SyncDriver.GetResult() == true)
                    {
                        // The token stays cached here, so a following Sync can skip the login
                        // form.
                        return true;
                    }
                    // True only when the result XML shows an authentication failure and a fresh
                    // login succeeded.
                    if (ProcessErrorResults())
                    {
                        // The retry is checked the same way as the first attempt, including
                        // GetResult.
                        return _Meldevik_Snc_SyncDriver.GetCompanyInfo(_Email, 
                                                                    _SecurityToken, 
                                                                    strExternalCoId, 
                                                                    strDesktopProductId) == true &&
                               _Meldevik_Snc_SyncDriver.GetResult() == true;
                    }
                    // No retry was possible, so the credentials are dropped and the next call
                    // prompts again.
                    ResetSecurity();
                    return false;
                }
                ResetSecurity();
                return false;
            }
            catch (Exception exc)
            {
                // A login-form failure during the retry path also throws and ends here, which
                // clears the credentials before wrapping.
                ResetSecurity();
                throw new Exception("Exception occurred during company info retrieval.", exc);
            }
        }

        /// <summary>
        /// Example: after a successful GetCompanyInfo the token is cached, so no form opens. If the
        /// inner Sync then fails with the authentication-failure text in its result XML, the token
        /// is cleared, the form opens once, and the second Sync decides the result.
        /// </summary>
        public bool Sync(string strCoId, 
                         string strDesktopProductId, 
                         string strExternalCoId, 
                         string strUserDefined)
        {
            try
            {
                if (AuthenticateInternal() == true)
                {
                    if (_Meldevik_Snc_SyncDriver.Sync(_Email, 
                                                    _SecurityToken, 
                                                    strCoId, 
                                                    strDesktopProductId, 
                                                    strExternalCoId, 
                                                    strUserDefined) == true &&
                        _Meldevik_Snc_SyncDriver.GetResult() == true)
                    {
                        ResetSecurity();
                        return true;
                    }
                    if (ProcessErrorResults())
                    {
                        bool success = _Meldevik_Snc_SyncDriver.Sync(_Email, 
                                                                    _SecurityToken, 
                                                                    strCoId, 
                                                                    strDesktopProductId, 
                                                                    strExternalCoId, 
                                                                    strUserDefined) == true &&
                                       _Meldevik_Snc_SyncDriver.GetResult() == true;
                        // The outcome is captured before clearing because the retry must run with
                        // the new token; clearing first would send an empty one.
                        ResetSecurity();
                        return success;
                    }
                    ResetSecurity();
                    return false;
                }
                ResetSecurity();
                return false;
            }
            catch (Exception exc)
            {
                ResetSecurity();
                throw new Exception("Exception occurred during sync.", exc);
            }
        }

        /// <summary>
        /// Like the getters below, this forwards to the inner driver without any login and wraps
        /// failures in a message naming the operation.
        /// </summary>
        public bool GetResult()
        {
            try
            {
                return _Meldevik_Snc_SyncDriver.GetResult();
            }
            catch (Exception exc)
            {
                throw new Exception("Exception occurred during sync result retrieval.", exc);
            }
        }

        public string GetResultInfoXML()
        {
            try
            {
                return _Meldevik_Snc_SyncDriver.GetResultInfoXML();
            }
            catch (Exception exc)
            {
                throw new Exception("Exception occurred during result info retrieval.", exc);
            }
        }

        public int GetSeverity()
        {
            try
            {
                return _Meldevik_Snc_SyncDriver.GetSeverity();
            }
            catch (Exception exc)
            {
                throw new Exception("Exception occurred during sync severity retrieval.", exc);
            }
        }

        public string GetXML()
        {
            try
            {
                return _Meldevik_Snc_SyncDriver.GetXML();
            }
            catch (Exception exc)
            {
                throw new Exception("Exception occurred during XML retrieval.", exc);
            }
        }

        /// <summary>
        /// An empty token is the not-logged-in marker that AuthenticateInternal checks, so this
        /// forces the next call to show the login form.
        /// </summary>
        private void ResetSecurity()
        {
            _Email = string.Empty;
            _SecurityToken = string.Empty;
        }

        /// <summary>
        /// Returns true at once with a cached token; otherwise it needs AuthenticationURL and shows
        /// the login form modally.
        /// </summary>
        private bool AuthenticateInternal()
        {
            if (_SecurityToken != string.Empty)
            {
                // We have a token.  No need to throw up a login screen.
                return true;
            }
            string authenticationURL = string.Empty;
            // Null and empty both leave authenticationURL empty and reach the throw below.
            if (string.IsNullOrEmpty(AuthenticationURL) == false)
            {
            authenticationURL = AuthenticationURL;
            }
            if (authenticationURL == string.Empty)
            {
                throw new Exception("Authentication sync URL is not set.");
            }
            // The form's constructor parses the URL with new Uri, so a malformed value throws
            // UriFormatException here; using disposes the form after the dialog closes.
            using (var oCreds = new frmUserCredentials(authenticationURL))
            {
                DialogResult result = oCreds.ShowDialog();
                // The form sets OK and Success only after reading a non-empty token from the
                // success page.
                if (result == DialogResult.OK && oCreds.Success == true)
                {
                    _SecurityToken = oCreds.Token;
                    return true;
                }
                // The form returns Cancel when the page reports a cancelled sign-on; closing the
                // dialog window also gives Cancel.
                if (result == DialogResult.Cancel)
                {
                    return false;
                }
                // Abort and any other result reach here; for example, a failed logon page gives
                // the message "Authentication failure. Logon failed."
                throw new Exception(oCreds.Message);
            }
        }

        /// <summary>
        /// Matches the authentication-failure text anywhere in the result XML, case-sensitively. On
        /// a match the token is cleared and the user must log in again, so a cancelled login yields
        /// false and the caller gives up.
        /// </summary>
        private bool ProcessErrorResults()
        {
            if (_Meldevik_Snc_SyncDriver.GetResultInfoXML().Contains(Constants.AUTHENTICATION_FAILURE))
            {
                ResetSecurity();
                return AuthenticateInternal();
            }
            return false;
        }
    }
}
