/*
 * Contract for an e-mail target, including its serialized XML form, its enabled flag and its file
 * details.
 */
namespace Evdavia.NET.Publishing.Interfaces
{
    public interface IEmailMessage
    {
       FileOutput FileDetails { set; get; }
        bool isEnabled { set; get; }
        string To { set; get; }
        string CC { set; get; }
        string BCC { set; get; }
        string Subject { set; get; }
        string Body { set; get; }
        string Attachments { set; get; }
        string XML { get; }
    }
}
