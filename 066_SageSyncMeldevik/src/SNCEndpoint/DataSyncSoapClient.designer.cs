#pragma warning disable 1591

namespace Sage.Sync.Meldevik.SNCEndpoint {
    // The Task-based operations run the synchronous channel call on a worker: Mono's WCF client
    // reads a Task<T> reply as a data contract and cannot map it to the message contracts.
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    internal class DataSyncSoapClient : System.ServiceModel.ClientBase<Sage.Sync.Meldevik.SNCEndpoint.DataSyncSoap>, Sage.Sync.Meldevik.SNCEndpoint.DataSyncSoap {

        public DataSyncSoapClient() {
        }

        public DataSyncSoapClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }

        public DataSyncSoapClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }

        public DataSyncSoapClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }

        public DataSyncSoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Sage.Sync.Meldevik.SNCEndpoint.AuthenticatePassportResponse Sage.Sync.Meldevik.SNCEndpoint.DataSyncSoap.AuthenticatePassport(Sage.Sync.Meldevik.SNCEndpoint.AuthenticatePassportRequest request) {
            return base.Channel.AuthenticatePassport(request);
        }

        public Sage.Sync.Meldevik.SNCEndpoint.ReturnValues AuthenticatePassport(string strEmail, string strPassword) {
            Sage.Sync.Meldevik.SNCEndpoint.AuthenticatePassportRequest inValue = new Sage.Sync.Meldevik.SNCEndpoint.AuthenticatePassportRequest();
            inValue.Body = new Sage.Sync.Meldevik.SNCEndpoint.AuthenticatePassportRequestBody();
            inValue.Body.strEmail = strEmail;
            inValue.Body.strPassword = strPassword;
            Sage.Sync.Meldevik.SNCEndpoint.AuthenticatePassportResponse retVal = ((Sage.Sync.Meldevik.SNCEndpoint.DataSyncSoap)(this)).AuthenticatePassport(inValue);
            return retVal.Body.AuthenticatePassportResult;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<Sage.Sync.Meldevik.SNCEndpoint.AuthenticatePassportResponse> Sage.Sync.Meldevik.SNCEndpoint.DataSyncSoap.AuthenticatePassportAsync(Sage.Sync.Meldevik.SNCEndpoint.AuthenticatePassportRequest request) {
            return System.Threading.Tasks.Task.Run(() => base.Channel.AuthenticatePassport(request));
        }

        public System.Threading.Tasks.Task<Sage.Sync.Meldevik.SNCEndpoint.AuthenticatePassportResponse> AuthenticatePassportAsync(string strEmail, string strPassword) {
            Sage.Sync.Meldevik.SNCEndpoint.AuthenticatePassportRequest inValue = new Sage.Sync.Meldevik.SNCEndpoint.AuthenticatePassportRequest();
            inValue.Body = new Sage.Sync.Meldevik.SNCEndpoint.AuthenticatePassportRequestBody();
            inValue.Body.strEmail = strEmail;
            inValue.Body.strPassword = strPassword;
            return ((Sage.Sync.Meldevik.SNCEndpoint.DataSyncSoap)(this)).AuthenticatePassportAsync(inValue);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Sage.Sync.Meldevik.SNCEndpoint.GetCompanyInfoResponse Sage.Sync.Meldevik.SNCEndpoint.DataSyncSoap.GetCompanyInfo(Sage.Sync.Meldevik.SNCEndpoint.GetCompanyInfoRequest request) {
            return base.Channel.GetCompanyInfo(request);
        }

        public Sage.Sync.Meldevik.SNCEndpoint.ReturnValues GetCompanyInfo(string strEmail, string strPassword, string strExternalCoId, string strDesktopProductId) {
            Sage.Sync.Meldevik.SNCEndpoint.GetCompanyInfoRequest inValue = new Sage.Sync.Meldevik.SNCEndpoint.GetCompanyInfoRequest();
            inValue.Body = new Sage.Sync.Meldevik.SNCEndpoint.GetCompanyInfoRequestBody();
            inValue.Body.strEmail = strEmail;
            inValue.Body.strPassword = strPassword;
            inValue.Body.strExternalCoId = strExternalCoId;
            inValue.Body.strDesktopProductId = strDesktopProductId;
            Sage.Sync.Meldevik.SNCEndpoint.GetCompanyInfoResponse retVal = ((Sage.Sync.Meldevik.SNCEndpoint.DataSyncSoap)(this)).GetCompanyInfo(inValue);
            return retVal.Body.GetCompanyInfoResult;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<Sage.Sync.Meldevik.SNCEndpoint.GetCompanyInfoResponse> Sage.Sync.Meldevik.SNCEndpoint.DataSyncSoap.GetCompanyInfoAsync(Sage.Sync.Meldevik.SNCEndpoint.GetCompanyInfoRequest request) {
            return System.Threading.Tasks.Task.Run(() => base.Channel.GetCompanyInfo(request));
        }

        public System.Threading.Tasks.Task<Sage.Sync.Meldevik.SNCEndpoint.GetCompanyInfoResponse> GetCompanyInfoAsync(string strEmail, string strPassword, string strExternalCoId, string strDesktopProductId) {
            Sage.Sync.Meldevik.SNCEndpoint.GetCompanyInfoRequest inValue = new Sage.Sync.Meldevik.SNCEndpoint.GetCompanyInfoRequest();
            inValue.Body = new Sage.Sync.Meldevik.SNCEndpoint.GetCompanyInfoRequestBody();
            inValue.Body.strEmail = strEmail;
            inValue.Body.strPassword = strPassword;
            inValue.Body.strExternalCoId = strExternalCoId;
            inValue.Body.strDesktopProductId = strDesktopProductId;
            return ((Sage.Sync.Meldevik.SNCEndpoint.DataSyncSoap)(this)).GetCompanyInfoAsync(inValue);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Sage.Sync.Meldevik.SNCEndpoint.InitializeSyncResponse Sage.Sync.Meldevik.SNCEndpoint.DataSyncSoap.InitializeSync(Sage.Sync.Meldevik.SNCEndpoint.InitializeSyncRequest request) {
            return base.Channel.InitializeSync(request);
        }

        public Sage.Sync.Meldevik.SNCEndpoint.ReturnValues InitializeSync(string strEmail, string strPassword, string strCoId, string strDesktopProductId, string strExternalCoId) {
            Sage.Sync.Meldevik.SNCEndpoint.InitializeSyncRequest inValue = new Sage.Sync.Meldevik.SNCEndpoint.InitializeSyncRequest();
            inValue.Body = new Sage.Sync.Meldevik.SNCEndpoint.InitializeSyncRequestBody();
            inValue.Body.strEmail = strEmail;
            inValue.Body.strPassword = strPassword;
            inValue.Body.strCoId = strCoId;
            inValue.Body.strDesktopProductId = strDesktopProductId;
            inValue.Body.strExternalCoId = strExternalCoId;
            Sage.Sync.Meldevik.SNCEndpoint.InitializeSyncResponse retVal = ((Sage.Sync.Meldevik.SNCEndpoint.DataSyncSoap)(this)).InitializeSync(inValue);
            return retVal.Body.InitializeSyncResult;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<Sage.Sync.Meldevik.SNCEndpoint.InitializeSyncResponse> Sage.Sync.Meldevik.SNCEndpoint.DataSyncSoap.InitializeSyncAsync(Sage.Sync.Meldevik.SNCEndpoint.InitializeSyncRequest request) {
            return System.Threading.Tasks.Task.Run(() => base.Channel.InitializeSync(request));
        }

        public System.Threading.Tasks.Task<Sage.Sync.Meldevik.SNCEndpoint.InitializeSyncResponse> InitializeSyncAsync(string strEmail, string strPassword, string strCoId, string strDesktopProductId, string strExternalCoId) {
            Sage.Sync.Meldevik.SNCEndpoint.InitializeSyncRequest inValue = new Sage.Sync.Meldevik.SNCEndpoint.InitializeSyncRequest();
            inValue.Body = new Sage.Sync.Meldevik.SNCEndpoint.InitializeSyncRequestBody();
            inValue.Body.strEmail = strEmail;
            inValue.Body.strPassword = strPassword;
            inValue.Body.strCoId = strCoId;
            inValue.Body.strDesktopProductId = strDesktopProductId;
            inValue.Body.strExternalCoId = strExternalCoId;
            return ((Sage.Sync.Meldevik.SNCEndpoint.DataSyncSoap)(this)).InitializeSyncAsync(inValue);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Sage.Sync.Meldevik.SNCEndpoint.ProvideDataResponse Sage.Sync.Meldevik.SNCEndpoint.DataSyncSoap.ProvideData(Sage.Sync.Meldevik.SNCEndpoint.ProvideDataRequest request) {
            return base.Channel.ProvideData(request);
        }

        public Sage.Sync.Meldevik.SNCEndpoint.ReturnValues ProvideData(string strEmail, string strPassword, string strSyncGuid, string strType, string strVersion) {
            Sage.Sync.Meldevik.SNCEndpoint.ProvideDataRequest inValue = new Sage.Sync.Meldevik.SNCEndpoint.ProvideDataRequest();
            inValue.Body = new Sage.Sync.Meldevik.SNCEndpoint.ProvideDataRequestBody();
            inValue.Body.strEmail = strEmail;
            inValue.Body.strPassword = strPassword;
            inValue.Body.strSyncGuid = strSyncGuid;
            inValue.Body.strType = strType;
            inValue.Body.strVersion = strVersion;
            Sage.Sync.Meldevik.SNCEndpoint.ProvideDataResponse retVal = ((Sage.Sync.Meldevik.SNCEndpoint.DataSyncSoap)(this)).ProvideData(inValue);
            return retVal.Body.ProvideDataResult;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<Sage.Sync.Meldevik.SNCEndpoint.ProvideDataResponse> Sage.Sync.Meldevik.SNCEndpoint.DataSyncSoap.ProvideDataAsync(Sage.Sync.Meldevik.SNCEndpoint.ProvideDataRequest request) {
            return System.Threading.Tasks.Task.Run(() => base.Channel.ProvideData(request));
        }

        public System.Threading.Tasks.Task<Sage.Sync.Meldevik.SNCEndpoint.ProvideDataResponse> ProvideDataAsync(string strEmail, string strPassword, string strSyncGuid, string strType, string strVersion) {
            Sage.Sync.Meldevik.SNCEndpoint.ProvideDataRequest inValue = new Sage.Sync.Meldevik.SNCEndpoint.ProvideDataRequest();
            inValue.Body = new Sage.Sync.Meldevik.SNCEndpoint.ProvideDataRequestBody();
            inValue.Body.strEmail = strEmail;
            inValue.Body.strPassword = strPassword;
            inValue.Body.strSyncGuid = strSyncGuid;
            inValue.Body.strType = strType;
            inValue.Body.strVersion = strVersion;
            return ((Sage.Sync.Meldevik.SNCEndpoint.DataSyncSoap)(this)).ProvideDataAsync(inValue);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Sage.Sync.Meldevik.SNCEndpoint.ReceiveDataResponse Sage.Sync.Meldevik.SNCEndpoint.DataSyncSoap.ReceiveData(Sage.Sync.Meldevik.SNCEndpoint.ReceiveDataRequest request) {
            return base.Channel.ReceiveData(request);
        }

        public Sage.Sync.Meldevik.SNCEndpoint.ReturnValues ReceiveData(string strEmail, string strPassword, string strSyncGuid, string strType, string strVersion, string strIn, string strIsConfirmation) {
            Sage.Sync.Meldevik.SNCEndpoint.ReceiveDataRequest inValue = new Sage.Sync.Meldevik.SNCEndpoint.ReceiveDataRequest();
            inValue.Body = new Sage.Sync.Meldevik.SNCEndpoint.ReceiveDataRequestBody();
            inValue.Body.strEmail = strEmail;
            inValue.Body.strPassword = strPassword;
            inValue.Body.strSyncGuid = strSyncGuid;
            inValue.Body.strType = strType;
            inValue.Body.strVersion = strVersion;
            inValue.Body.strIn = strIn;
            inValue.Body.strIsConfirmation = strIsConfirmation;
            Sage.Sync.Meldevik.SNCEndpoint.ReceiveDataResponse retVal = ((Sage.Sync.Meldevik.SNCEndpoint.DataSyncSoap)(this)).ReceiveData(inValue);
            return retVal.Body.ReceiveDataResult;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<Sage.Sync.Meldevik.SNCEndpoint.ReceiveDataResponse> Sage.Sync.Meldevik.SNCEndpoint.DataSyncSoap.ReceiveDataAsync(Sage.Sync.Meldevik.SNCEndpoint.ReceiveDataRequest request) {
            return System.Threading.Tasks.Task.Run(() => base.Channel.ReceiveData(request));
        }

        public System.Threading.Tasks.Task<Sage.Sync.Meldevik.SNCEndpoint.ReceiveDataResponse> ReceiveDataAsync(string strEmail, string strPassword, string strSyncGuid, string strType, string strVersion, string strIn, string strIsConfirmation) {
            Sage.Sync.Meldevik.SNCEndpoint.ReceiveDataRequest inValue = new Sage.Sync.Meldevik.SNCEndpoint.ReceiveDataRequest();
            inValue.Body = new Sage.Sync.Meldevik.SNCEndpoint.ReceiveDataRequestBody();
            inValue.Body.strEmail = strEmail;
            inValue.Body.strPassword = strPassword;
            inValue.Body.strSyncGuid = strSyncGuid;
            inValue.Body.strType = strType;
            inValue.Body.strVersion = strVersion;
            inValue.Body.strIn = strIn;
            inValue.Body.strIsConfirmation = strIsConfirmation;
            return ((Sage.Sync.Meldevik.SNCEndpoint.DataSyncSoap)(this)).ReceiveDataAsync(inValue);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Sage.Sync.Meldevik.SNCEndpoint.UpdateStatusResponse Sage.Sync.Meldevik.SNCEndpoint.DataSyncSoap.UpdateStatus(Sage.Sync.Meldevik.SNCEndpoint.UpdateStatusRequest request) {
            return base.Channel.UpdateStatus(request);
        }

        public Sage.Sync.Meldevik.SNCEndpoint.ReturnValues UpdateStatus(string strEmail, string strPassword, string strSyncGuid, string strStatus) {
            Sage.Sync.Meldevik.SNCEndpoint.UpdateStatusRequest inValue = new Sage.Sync.Meldevik.SNCEndpoint.UpdateStatusRequest();
            inValue.Body = new Sage.Sync.Meldevik.SNCEndpoint.UpdateStatusRequestBody();
            inValue.Body.strEmail = strEmail;
            inValue.Body.strPassword = strPassword;
            inValue.Body.strSyncGuid = strSyncGuid;
            inValue.Body.strStatus = strStatus;
            Sage.Sync.Meldevik.SNCEndpoint.UpdateStatusResponse retVal = ((Sage.Sync.Meldevik.SNCEndpoint.DataSyncSoap)(this)).UpdateStatus(inValue);
            return retVal.Body.UpdateStatusResult;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<Sage.Sync.Meldevik.SNCEndpoint.UpdateStatusResponse> Sage.Sync.Meldevik.SNCEndpoint.DataSyncSoap.UpdateStatusAsync(Sage.Sync.Meldevik.SNCEndpoint.UpdateStatusRequest request) {
            return System.Threading.Tasks.Task.Run(() => base.Channel.UpdateStatus(request));
        }

        public System.Threading.Tasks.Task<Sage.Sync.Meldevik.SNCEndpoint.UpdateStatusResponse> UpdateStatusAsync(string strEmail, string strPassword, string strSyncGuid, string strStatus) {
            Sage.Sync.Meldevik.SNCEndpoint.UpdateStatusRequest inValue = new Sage.Sync.Meldevik.SNCEndpoint.UpdateStatusRequest();
            inValue.Body = new Sage.Sync.Meldevik.SNCEndpoint.UpdateStatusRequestBody();
            inValue.Body.strEmail = strEmail;
            inValue.Body.strPassword = strPassword;
            inValue.Body.strSyncGuid = strSyncGuid;
            inValue.Body.strStatus = strStatus;
            return ((Sage.Sync.Meldevik.SNCEndpoint.DataSyncSoap)(this)).UpdateStatusAsync(inValue);
        }
    }
}
#pragma warning restore 1591
