#pragma warning disable 1591

namespace Sage.Sync.Meldevik.SNCEndpoint {
    using System.Runtime.Serialization;
    using System.ServiceModel;

    /// <summary>
    /// What every service operation returns: the payload and the ResultInfo, both as text.
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [DataContract(Name="ReturnValues", Namespace="http://tempuri.org/")]
    internal partial class ReturnValues {
        [DataMember(EmitDefaultValue=false)]
        public string Data { get; set; }

        [DataMember(EmitDefaultValue=false, Order=1)]
        public string ResultInfo { get; set; }
    }

    [MessageContract(IsWrapped=false)]
    internal partial class AuthenticatePassportRequest {
        [MessageBodyMember(Name="AuthenticatePassport", Namespace="http://tempuri.org/", Order=0)]
        public AuthenticatePassportRequestBody Body;
    }

    [DataContract(Namespace="http://tempuri.org/")]
    internal partial class AuthenticatePassportRequestBody {
        [DataMember(EmitDefaultValue=false, Order=0)] public string strEmail;
        [DataMember(EmitDefaultValue=false, Order=1)] public string strPassword;
    }

    [MessageContract(IsWrapped=false)]
    internal partial class AuthenticatePassportResponse {
        [MessageBodyMember(Name="AuthenticatePassportResponse", Namespace="http://tempuri.org/", Order=0)]
        public AuthenticatePassportResponseBody Body;
    }

    [DataContract(Namespace="http://tempuri.org/")]
    internal partial class AuthenticatePassportResponseBody {
        [DataMember(EmitDefaultValue=false, Order=0)] public ReturnValues AuthenticatePassportResult;
    }

    [MessageContract(IsWrapped=false)]
    internal partial class GetCompanyInfoRequest {
        [MessageBodyMember(Name="GetCompanyInfo", Namespace="http://tempuri.org/", Order=0)]
        public GetCompanyInfoRequestBody Body;
    }

    [DataContract(Namespace="http://tempuri.org/")]
    internal partial class GetCompanyInfoRequestBody {
        [DataMember(EmitDefaultValue=false, Order=0)] public string strEmail;
        [DataMember(EmitDefaultValue=false, Order=1)] public string strPassword;
        [DataMember(EmitDefaultValue=false, Order=2)] public string strExternalCoId;
        [DataMember(EmitDefaultValue=false, Order=3)] public string strDesktopProductId;
    }

    [MessageContract(IsWrapped=false)]
    internal partial class GetCompanyInfoResponse {
        [MessageBodyMember(Name="GetCompanyInfoResponse", Namespace="http://tempuri.org/", Order=0)]
        public GetCompanyInfoResponseBody Body;
    }

    [DataContract(Namespace="http://tempuri.org/")]
    internal partial class GetCompanyInfoResponseBody {
        [DataMember(EmitDefaultValue=false, Order=0)] public ReturnValues GetCompanyInfoResult;
    }

    [MessageContract(IsWrapped=false)]
    internal partial class InitializeSyncRequest {
        [MessageBodyMember(Name="InitializeSync", Namespace="http://tempuri.org/", Order=0)]
        public InitializeSyncRequestBody Body;
    }

    [DataContract(Namespace="http://tempuri.org/")]
    internal partial class InitializeSyncRequestBody {
        [DataMember(EmitDefaultValue=false, Order=0)] public string strEmail;
        [DataMember(EmitDefaultValue=false, Order=1)] public string strPassword;
        [DataMember(EmitDefaultValue=false, Order=2)] public string strCoId;
        [DataMember(EmitDefaultValue=false, Order=3)] public string strDesktopProductId;
        [DataMember(EmitDefaultValue=false, Order=4)] public string strExternalCoId;
    }

    [MessageContract(IsWrapped=false)]
    internal partial class InitializeSyncResponse {
        [MessageBodyMember(Name="InitializeSyncResponse", Namespace="http://tempuri.org/", Order=0)]
        public InitializeSyncResponseBody Body;
    }

    [DataContract(Namespace="http://tempuri.org/")]
    internal partial class InitializeSyncResponseBody {
        [DataMember(EmitDefaultValue=false, Order=0)] public ReturnValues InitializeSyncResult;
    }

    [MessageContract(IsWrapped=false)]
    internal partial class ProvideDataRequest {
        [MessageBodyMember(Name="ProvideData", Namespace="http://tempuri.org/", Order=0)]
        public ProvideDataRequestBody Body;
    }

    [DataContract(Namespace="http://tempuri.org/")]
    internal partial class ProvideDataRequestBody {
        [DataMember(EmitDefaultValue=false, Order=0)] public string strEmail;
        [DataMember(EmitDefaultValue=false, Order=1)] public string strPassword;
        [DataMember(EmitDefaultValue=false, Order=2)] public string strSyncGuid;
        [DataMember(EmitDefaultValue=false, Order=3)] public string strType;
        [DataMember(EmitDefaultValue=false, Order=4)] public string strVersion;
    }

    [MessageContract(IsWrapped=false)]
    internal partial class ProvideDataResponse {
        [MessageBodyMember(Name="ProvideDataResponse", Namespace="http://tempuri.org/", Order=0)]
        public ProvideDataResponseBody Body;
    }

    [DataContract(Namespace="http://tempuri.org/")]
    internal partial class ProvideDataResponseBody {
        [DataMember(EmitDefaultValue=false, Order=0)] public ReturnValues ProvideDataResult;
    }

    [MessageContract(IsWrapped=false)]
    internal partial class ReceiveDataRequest {
        [MessageBodyMember(Name="ReceiveData", Namespace="http://tempuri.org/", Order=0)]
        public ReceiveDataRequestBody Body;
    }

    [DataContract(Namespace="http://tempuri.org/")]
    internal partial class ReceiveDataRequestBody {
        [DataMember(EmitDefaultValue=false, Order=0)] public string strEmail;
        [DataMember(EmitDefaultValue=false, Order=1)] public string strPassword;
        [DataMember(EmitDefaultValue=false, Order=2)] public string strSyncGuid;
        [DataMember(EmitDefaultValue=false, Order=3)] public string strType;
        [DataMember(EmitDefaultValue=false, Order=4)] public string strVersion;
        [DataMember(EmitDefaultValue=false, Order=5)] public string strIn;
        [DataMember(EmitDefaultValue=false, Order=6)] public string strIsConfirmation;
    }

    [MessageContract(IsWrapped=false)]
    internal partial class ReceiveDataResponse {
        [MessageBodyMember(Name="ReceiveDataResponse", Namespace="http://tempuri.org/", Order=0)]
        public ReceiveDataResponseBody Body;
    }

    [DataContract(Namespace="http://tempuri.org/")]
    internal partial class ReceiveDataResponseBody {
        [DataMember(EmitDefaultValue=false, Order=0)] public ReturnValues ReceiveDataResult;
    }

    [MessageContract(IsWrapped=false)]
    internal partial class UpdateStatusRequest {
        [MessageBodyMember(Name="UpdateStatus", Namespace="http://tempuri.org/", Order=0)]
        public UpdateStatusRequestBody Body;
    }

    [DataContract(Namespace="http://tempuri.org/")]
    internal partial class UpdateStatusRequestBody {
        [DataMember(EmitDefaultValue=false, Order=0)] public string strEmail;
        [DataMember(EmitDefaultValue=false, Order=1)] public string strPassword;
        [DataMember(EmitDefaultValue=false, Order=2)] public string strSyncGuid;
        [DataMember(EmitDefaultValue=false, Order=3)] public string strStatus;
    }

    [MessageContract(IsWrapped=false)]
    internal partial class UpdateStatusResponse {
        [MessageBodyMember(Name="UpdateStatusResponse", Namespace="http://tempuri.org/", Order=0)]
        public UpdateStatusResponseBody Body;
    }

    [DataContract(Namespace="http://tempuri.org/")]
    internal partial class UpdateStatusResponseBody {
        [DataMember(EmitDefaultValue=false, Order=0)] public ReturnValues UpdateStatusResult;
    }
}
#pragma warning restore 1591
