/*
 * Contract for an FTP target that exposes both the plain Password and its stored scrambled form,
 * PWD.
 */
namespace Evdavia.NET.Publishing.Interfaces
{
    public interface IFTPPublishPoint
    {
        FileOutput FileDetails { set; get; }
        bool isEnabled { set; get; }
        string Server { set; get; }
        string Folder { set; get; }
        string Username { set; get; }
        string Password { set; get; }
        string PWD { set; get; }
    }
}
