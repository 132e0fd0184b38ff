/*
 * Contract for a text-message target, with recipients and body.
 */
namespace Evdavia.NET.Publishing.Interfaces
{
    public interface ISMSMessage
    {
        string To { set; get; }
        string Body { set; get; }
    }
}
