using System;
using System.CodeDom.Compiler;
using System.ServiceModel;
using System.Threading.Tasks;

namespace Sage.Sync.Meldevik.SNCEndpoint {
    [GeneratedCode("System.ServiceModel", "4.0.0.0"), ServiceContract(ConfigurationName = "SNCEndpoint.DataSyncSoap")]
    internal interface DataSyncSoap {
        [OperationContract(Action = "http://tempuri.org/AuthenticatePassport", ReplyAction="*")]
        AuthenticatePassportResponse AuthenticatePassport(AuthenticatePassportRequest request);

        [OperationContract(Action = "http://tempuri.org/AuthenticatePassport", ReplyAction="*")]
        Task<AuthenticatePassportResponse> AuthenticatePassportAsync(AuthenticatePassportRequest request);

        [OperationContract(Action = "http://tempuri.org/GetCompanyInfo", ReplyAction="*")]
        GetCompanyInfoResponse GetCompanyInfo(GetCompanyInfoRequest request);

        [OperationContract(Action = "http://tempuri.org/GetCompanyInfo", ReplyAction="*")]
        Task<GetCompanyInfoResponse> GetCompanyInfoAsync(GetCompanyInfoRequest request);

        [OperationContract(Action = "http://tempuri.org/InitializeSync", ReplyAction="*")]
        InitializeSyncResponse InitializeSync(InitializeSyncRequest request);

        [OperationContract(Action = "http://tempuri.org/InitializeSync", ReplyAction="*")]
        Task<InitializeSyncResponse> InitializeSyncAsync(InitializeSyncRequest request);

        [OperationContract(Action = "http://tempuri.org/ProvideData", ReplyAction="*")]
        ProvideDataResponse ProvideData(ProvideDataRequest request);

        [OperationContract(Action = "http://tempuri.org/ProvideData", ReplyAction="*")]
        Task<ProvideDataResponse> ProvideDataAsync(ProvideDataRequest request);

        [OperationContract(Action = "http://tempuri.org/ReceiveData", ReplyAction="*")]
        ReceiveDataResponse ReceiveData(ReceiveDataRequest request);

        [OperationContract(Action = "http://tempuri.org/ReceiveData", ReplyAction="*")]
        Task<ReceiveDataResponse> ReceiveDataAsync(ReceiveDataRequest request);

        [OperationContract(Action = "http://tempuri.org/UpdateStatus", ReplyAction="*")]
        UpdateStatusResponse UpdateStatus(UpdateStatusRequest request);

        [OperationContract(Action = "http://tempuri.org/UpdateStatus", ReplyAction="*")]
        Task<UpdateStatusResponse> UpdateStatusAsync(UpdateStatusRequest request);
    }
}
