/*
 * Contract for one saved directive: its file path plus one target for each publishing channel.
 */
namespace Evdavia.NET.Publishing.Interfaces
{
    public interface IPublishDirective
    {
        string File { set; get; }
        IEmailMessage EmaileDirective { set; get; }
        ISMSMessage SMSDirective { set; get; }
        IWebPublishPoint WebDirective { set; get; }
        ISharePoint SharePointDirective { set; get; }
        IDirectoryPublishPoint DirectoryDirective { set; get; }
        IFTPPublishPoint FTPDirective { set; get; }
    }
}
