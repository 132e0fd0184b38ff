using System;
using System.Configuration;
using System.Text;
using System.Windows.Forms;

using Sage.Sync.Meldevik.Configuration;
using Sage.Sync.Meldevik.DataTypes;
using Sage.Sync.Meldevik.Helpers;
using Sage.Sync.Meldevik.Xml;

namespace Sage.Sync.Meldevik.Implementations
{
    /// <summary>
    /// Drives one sync session at a time through the shared Sync instance and keeps the
    /// ReturnValues of the most recent call, which GetResult, GetSeverity, ResultInfo, GetXML and
    /// GetResultInfoXML report.
    /// </summary>
    internal class SyncDriver : Interfaces.ISyncDriver, Interfaces._ISyncDriverEvents
    {
        #region private members
        /// <summary>
        /// Default Encoding Name
        /// </summary>
        private const string DefaultEncodingName = "iso-8859-1";

        /// <summary>
        /// Sync Instance
        /// </summary>
        private Sync SyncInstance { get; set; }

        /// <summary>
        /// Last result from any of the operations
        /// </summary>
        private ReturnValues LastResult { get; set; }

        /// <summary>
        /// Cancel requested indicator for instance
        /// </summary>
        private bool Canceling { get; set; }

        /// <summary>
        /// Running indicator for instance
        /// </summary>
        private bool Processing { get; set; }

        /// <summary>
        /// Logger for the class
        /// </summary>
        private Logger Log = new Logger();
        #endregion

        #region constructors
        /// <summary>
        /// Creates a new instance of the class
        /// </summary>
        public SyncDriver()
        {
            Processing = false;
            Canceling = false;
            // Payloads default to ISO-8859-1 until PayloadEncoding is set.
            SyncInstance = new Sync(Encoding.GetEncoding(DefaultEncodingName));
            LastResult = new ReturnValues();
        }
        #endregion

        #region ILog private methods
        private string BuildEmailInfoForLog(string strEmail)
        {
            return String.Format("Email={0}", strEmail);
        }

        private string BuildSyncInfoForLog(
            string strEmail,
            string strCoId,
            string strDesktopProductId)
        {
            return String.Format("{0} CoId={1} DesktopProductId={2}",
                BuildEmailInfoForLog(strEmail), strCoId, strDesktopProductId);
        }
        #endregion

        #region private methods
        /// <summary>
        /// Checks to see if cancelling was requested
        /// </summary>
        /// <returns></returns>
        private bool CheckForCancel()
        {
            // Canceling is set by Cancel, which can run during the DoEvents calls in the status
            // events, so the loop checks it once before each step.
            if (Canceling)
            {
                Log.LogIt("CheckForCancel()", "Sync canceled!", "", false);
                OnUpdateStatus(0, 0, "Sync canceled!");
            }
            return Canceling;
        }

        /// <summary>
        /// Single method to determine status of each sync
        /// </summary>
        private void ProcessStatus(
            int Step,
            Driver driver)
        {
            string sStatus = String.Empty;
            if (driver.Action == SyncAction.Get)
            {
                sStatus = "Receiving ";
            }
            else if (driver.Action == SyncAction.Send)
            {
                sStatus = "Sending ";
            }
            else
            {
                sStatus = "Processing ";
            }

            sStatus += driver.Description;
            // The driver type string must be numeric, since int.Parse throws otherwise; inside the
            // step loop that exception is caught as a sync step error.
            OnUpdateStatus(Step, int.Parse(driver.Type), sStatus);
        }

        /// <summary>
        /// Event handler for firing a new custom event
        /// Indicates the status of the curret operation on update
        /// </summary>
        ///
        ///<param name="lngCurStep">
        /// Identifies the number of items processed sofar
        /// </param>
        ///
        ///<param name="lngSyncType">
        /// Identifies the sync type being processed
        ///</param>
        ///
        ///<param name="strStatus">
        /// The status to shown for the current sync operation
        ///</param>
        private void OnUpdateStatus(
            int lngCurStep,
            int lngSyncType,
            string strStatus)
        {
            // The delegate is copied to a local so a handler removed between the null check and
            // the call does not cause a null call.
            UpdateStatusHandler updateStatus = UpdateStatus;
            if (updateStatus != null) updateStatus(lngCurStep, lngSyncType, strStatus);

            // Pumps the message queue so a Windows Forms caller can repaint and click Cancel while
            // Sync runs on the UI thread. Event handlers can therefore re-enter this object during
            // a sync.
            Application.DoEvents();
        }

        /// <summary>
        /// Event handler for firing a new custom event
        /// Indicates the number of sync steps required
        /// </summary>
        ///<param name="lngSteps">
        /// The of sync operations required
        ///</param>
        private void OnUpdateSyncSteps(
            int lngSteps)
        {
            // Copied to a local for the same reason as in OnUpdateStatus.
            SyncStepsHandler syncSteps = SyncSteps;
            if (syncSteps != null) syncSteps(lngSteps);

            // Same message pumping as OnUpdateStatus, so Cancel can be pressed while the step
            // count is announced.
            Application.DoEvents();
        }
        #endregion

        #region ISyncDriver Members
        /// <summary>
        /// Status Update Event Handler
        /// </summary>
        public event UpdateStatusHandler UpdateStatus;

        /// <summary>
        /// Sync Step Event Handler
        /// </summary>
        public event SyncStepsHandler SyncSteps;

        ///<summary>
        /// Meldevik Sync service URL
        ///</summary>
        public string URL
        {
            get { return SyncInstance.HTTPURL; }
            set { SyncInstance.HTTPURL = value; }
        }

        /// <summary>
        /// Meldevik Sync service WEB TIMEOUT
        /// </summary>
        public int TimeOut
        {
            get { return SyncInstance.WEBTIMEOUT; }
            set { SyncInstance.WEBTIMEOUT = value; }
        }

        /// <summary>
        /// Meldevik Sync service proxy
        /// </summary>
        public bool UseProxy
        {
            get { return SyncInstance.UseProxy; }
            set { SyncInstance.UseProxy = value; }
        }

        /// <summary>
        /// Last result details from any of the operations
        /// </summary>
        public ResultInfo ResultInfo
        {
            get { return LastResult.ResultInfo; }
        }

        /// <summary>
        /// Last result severity
        /// </summary>
        public ResultSeverity Severity
        {
            // Reads severity from the same LastResult that every operation replaces, so it
            // reflects only the most recent call.
            get { return LastResult.ResultInfo.GetSeverity(); }
        }

        /// <summary>
        /// Gets or sets custom configuration settings
        /// </summary>
        public MeldevikSyncConfiguration Configuration
        {
            get { return SyncInstance.Configuration; }
            set { SyncInstance.Configuration = value; }
        }

        /// <summary>
        /// Gets or sets Encoding for payloads
        /// </summary>
        public Encoding PayloadEncoding
        {
            get { return SyncInstance.PayloadEncoding; }
            set { SyncInstance.PayloadEncoding = value; }
        }

        /// <summary>
        /// Public method for setting up the proxy
        /// </summary>
        public void SetProxy(
            string strProxy,
            short Port,
            string strUser,
            string strPassword)
        {
            // The proxy address is set before the credentials that apply to it.
            SyncInstance.SetProxy(strProxy, Port);
            SyncInstance.SetProxySecurity(strUser, strPassword);
        }

        /// <summary>
        /// Public method for logging on to the abrasync service.
        /// </summary>
        public bool AuthenticatePassport(
            string strEmail,
            string strPassword)
        {
            // The whole ReturnValues is replaced, so any earlier result is lost once this returns.
            this.LastResult = this.SyncInstance.AuthenticatePassport(strEmail, strPassword);
            return this.LastResult.ResultInfo.GetStatus() == ResultStatus.Success;
        }

        /// <summary>
        /// Public method for getting company information.
        /// </summary>
        public bool GetCompanyInfo(
            string strEmail,
            string strPassword,
            string strExternalCoId,
            string strDesktopProductId)
        {
            this.LastResult = this.SyncInstance.GetCompanyInfo(strEmail, strPassword, strExternalCoId, strDesktopProductId);
            return this.LastResult.ResultInfo.GetStatus() == ResultStatus.Success;
        }

        /// <summary>
        /// Public method for returning the xml stored in ReturnedData
        /// </summary>
        public string GetXML()
        {
            return this.LastResult.ReturnedData;
        }

        /// <summary>
        /// Public method for starting synchronization instance.
        /// </summary>
        public bool Sync(
            string strEmail,
            string strPassword,
            string strCoId,
            string strDesktopProductId,
            string strExternalCoId,
            string strUserDefined)
        {
            // Reset first so that a rejected or failed call never reports the result of an earlier
            // operation.
            LastResult = new ReturnValues();     //reset before use
            try
            {
                // Check if we are alreaddy processing a sync
                if (Processing) return false;
                // Processing guards against a second Sync call re-entering through DoEvents while
                // one is running. Every exit path must clear it again.
                Processing = true;
                // A cancel left over from an earlier run would otherwise stop this run before its
                // first step.
                Canceling = false;

                Log.LogIt("CSyncDriver::Sync()", string.Empty,
                    this.BuildSyncInfoForLog(strEmail, strCoId, strDesktopProductId), true);

                OnUpdateStatus(0, 0, "Getting sync driver information");

                //do the startup thing
                LastResult = SyncInstance.InitializeSync(
                    strEmail, strPassword, strCoId, strDesktopProductId, strExternalCoId);

                if (LastResult.ResultInfo.GetStatus() == ResultStatus.Success)
                {
                    //we have the xml, now get it parsd
                    Log.LogIt("CSyncDriver::Sync()", "Parsing driver xml", LastResult.ReturnedData, false);
                    Xml.DriverInfo driverInfo = null;
                    try
                    {
                        // A deserialization exception and a null result are both recorded as a
                        // parse error, which keeps the step loop from running.
                        driverInfo = SerializationHelper.Deserialize<Xml.DriverInfo>(LastResult.ReturnedData);

                        // Verify the contents were valid
                        if (driverInfo == null)
                        {
                            LastResult.ResultInfo.AddError(-1, "Could not parse the sync driver xml.", String.Empty);
                        }
                        else
                        {
                            try
                            {
                                // Validate reports a missing element as an ArgumentNullException,
                                // whose ParamName names the absent part in the error text.
                                driverInfo.Validate();
                            }
                            catch (ArgumentNullException ex)
                            {
                                LastResult.ResultInfo.AddError(-1,
                                    String.Format("Could not locate {0} in sync driver xml.", ex.ParamName), String.Empty);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        LastResult.ResultInfo.AddError(-1, "Could not parse the sync driver xml.", String.Empty);
                        LastResult.ResultInfo.AddException(ex);
                    }

                    // This check also covers the parse and validation errors added above, not only
                    // the InitializeSync status.
                    if (LastResult.ResultInfo.GetStatus() == ResultStatus.Success)
                    {
                        //done with that result, probably should not have these singles results here,
                        //but separate out the parsing, or more result results, but then we would pass two arguments, but we did not do that...yet
                        LastResult = new ReturnValues();

                        // Tell our client how many items they should expect
                        OnUpdateSyncSteps(driverInfo.Drivers.Count);

                        //got the xml, time to handle the sync types
                        try
                        {
                            // Steps run in the order the service lists them. Cancelling stops at
                            // the next step boundary, not partway through a step.
                            for (int iStep = 0; iStep < driverInfo.Drivers.Count; iStep++)
                            {
                                //see if cancel requested, if so get out
                                if (CheckForCancel()) break;

                                // Get our data structure
                                Driver driver = driverInfo.Drivers[iStep];

                                //show the progress indicators
                                ProcessStatus(iStep + 1, driver);
                                Log.LogIt("CSyncDriver::Sync()", "Processing sync", driver.ToString(), false);

                                // Create an instance of the desired driver
                                using (Helpers.COMInvokeSync comSync
                                        = new Helpers.COMInvokeSync(driver.ProgId))
                                {
                                    // Check to see if this driver supports the desired sync type
                                    int lngVersion = -1;
                                    // A failed version call or a version of zero or less skips the
                                    // step without recording an error, so the next steps still
                                    // run.
                                    if (!comSync.GetVersion(driver.Type, strUserDefined, out lngVersion) ||
                                        lngVersion <= 0)
                                    {
                                        Log.LogIt("CSyncDriver::Sync()",
                                            "Sync type not supported by client.", driver.ToString(), false);
                                        continue;
                                    }

                                    // Update the driver with what the client supports
                                    driver.Version = lngVersion.ToString();

                                    // Get or send sync data
                                    if (driver.Action == SyncAction.Get)
                                    {
                                        //call abrasync.Getdata
                                        LastResult = SyncInstance.GetData(
                                            strEmail, strPassword, driverInfo.SyncGuid,
                                            driver.Type, driver.Version);

                                        if (LastResult.ResultInfo.GetStatus() == ResultStatus.Success)
                                        {
                                            // call dll.datain
                                            if (comSync.DataIn(driver.Type,
                                                strExternalCoId, strUserDefined, LastResult.ReturnedData))
                                            {
                                                // call abrasync.SendConfirmation
                                                LastResult = SyncInstance.SendConfirmation(
                                                    strEmail, strPassword, driverInfo.SyncGuid,
                                                    driver.Type, driver.Version, LastResult.ReturnedData);
                                                // Confirmation is sent only after the adapter has
                                                // accepted the data; a failed confirmation ends the
                                                // whole sync.
                                                if (LastResult.ResultInfo.GetStatus() != ResultStatus.Success)
                                                {
                                                    Log.LogIt("CSyncDriver::Sync()", "Sync confirmation FAILED!", driver.ToString(), false);
                                                    break;
                                                }
                                            }
                                            else
                                            {
                                                // The successful GetData result is replaced so that
                                                // only the DataIn error is reported.
                                                LastResult = new ReturnValues();
                                                Log.LogIt("CSyncDriver::Sync()",
                                                    "Client sync adapter call DataIn failed.", driver.ToString(), false);
                                                LastResult.ResultInfo.AddError(-1,
                                                    "Client sync adapter call DataIn failed." + driver.ToString(), String.Empty);
                                                break;
                                            }
                                        }
                                        else
                                        {
                                            Log.LogIt("CSyncDriver::Sync()", "Sync FAILED!", driver.ToString(), false);
                                            break;
                                        }
                                    }
                                    else if (driver.Action == SyncAction.Send)
                                    {
                                        // Clear out the last result
                                        LastResult = new ReturnValues();

                                        // call dll.dataout
                                        string sSyncData;

                                        if (comSync.DataOut(driver.Type,
                                            strExternalCoId, strUserDefined, out sSyncData))
                                        {
                                            // call abrasync.senddata
                                            LastResult = SyncInstance.SendData(strEmail, strPassword,
                                                driverInfo.SyncGuid, driver.Type, driver.Version, sSyncData);

                                            if (LastResult.ResultInfo.GetStatus() != ResultStatus.Success)
                                            {
                                                Log.LogIt("CSyncDriver::Sync()", "Sync FAILED!", driver.ToString(), false);
                                                break;
                                            }
                                        }
                                        else
                                        {
                                            LastResult.ResultInfo.AddError(-1,
                                                "Client sync adapter call DataOut failed." + driver.ToString(), String.Empty);
                                            break;
                                        }
                                    }
                                    else
                                    {
                                        // An action other than Get or Send stops the sync with an
                                        // error.
                                        LastResult = new ReturnValues();
                                        LastResult.ResultInfo.AddError(-1,
                                            "Sync driver action is invalid." + driver.ToString(), String.Empty);
                                        break;
                                    }

                                    Log.LogIt("CSyncDriver::Sync()", "Sync Succeeded!", driver.ToString(), false);
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            // ReturnValues is reset before each step, so this guards only against
                            // a null left by a service call.
                            if (LastResult == null)
                            {
                                LastResult = new ReturnValues();
                            }
                            LastResult.ResultInfo.AddError(-1, "Error during sync steps.", String.Empty);
                            LastResult.ResultInfo.AddException(ex);
                        }
                    }

                    // Finalize the sync
                    if (LastResult.ResultInfo.GetStatus() == ResultStatus.Success && !Canceling)
                    {
                        // call abrasync.Updatestatus
                        LastResult = this.SyncInstance.UpdateStatus(
                            strEmail, strPassword, driverInfo.SyncGuid, SyncStatus.Complete);

                        if (LastResult.ResultInfo.GetStatus() == ResultStatus.Success)
                        {
                            Log.LogIt("CSyncDriver::Sync()", "SUCCESS!", false);
                        }
                        else
                        {
                            Log.LogIt("CSyncDriver::Sync()", "FAILED!", false);
                        }
                    }
                    else
                    {
                        try
                        {
                            // Without a SyncGuid there is no server session to close, for example
                            // when parsing failed.
                            if (driverInfo != null && !String.IsNullOrWhiteSpace(driverInfo.SyncGuid))
                            {
                                // Ensure we are calling with an instance
                                // that doesn't have any previous errors
                                Sync syncTemp = new Sync(SyncInstance);
                                // The result of this call is discarded, so LastResult keeps the
                                // error that caused the failure.
                                syncTemp.UpdateStatus(strEmail, strPassword, driverInfo.SyncGuid,
                                    Canceling ? SyncStatus.Cancelled : SyncStatus.Error);
                            }
                        }
                        catch
                        {
                            Log.LogIt("CSyncDriver::Sync()", "Error closing Sync Session on failed exit", false);
                        }

                        if (Canceling)
                        {
                            Log.LogIt("CSyncDriver::Sync()", "CANCELLED!", false);
                        }
                        else
                        {
                            Log.LogIt("CSyncDriver::Sync()", "FAILED!", false);
                        }
                    }
                }

                // Processing is cleared on this normal path, and also after the outer catch below.
                Processing = false;
                // A cancelled run returns false even when every finished step succeeded.
                return
                    LastResult.ResultInfo.GetStatus() == ResultStatus.Success
                    && !Canceling;
            }
            catch (Exception ex)
            {
                // LastResult is not updated here, so it holds whatever the last completed call
                // set.
                Log.LogIt("CSyncDriver::Sync()", "FAILED with unexpected exception!", ex.ToString(), false);
            }
            Processing = false;

            return false;
        }

        /// <summary>
        /// Returns the latest resultinfo as an xml string
        /// </summary>
        public string GetResultInfoXML()
        {
            Log.LogIt("CSyncDriver::GetResultInfoXML()", false);
            return SerializationHelper.Serialize<ResultInfo>(this.LastResult.ResultInfo);
        }

        /// <summary>
        /// Get the success or failure result of the last operation
        /// </summary>
        /// <returns>Success(True) or Failure(False)</returns>
        public bool GetResult()
        {
            Log.LogIt("CSyncDriver::GetResult()", false);
            return LastResult.ResultInfo.GetStatus() == ResultStatus.Success;
        }

        /// <summary>
        /// Indicates to cancel the current sync operatons
        /// </summary>
        public void Cancel()
        {
            Log.LogIt("CSyncDriver::Cancel()", false);
            // Only sets a flag; the running Sync notices it at the next step or at the finalize
            // check.
            Canceling = true;
        }

        /// <summary>
        /// Get the severity result of the last operation
        /// </summary>
        public int GetSeverity()
        {
            return LastResult.ResultInfo.Severity;
        }
        #endregion
    }
}
