/*
 * Contract for a web target, given only by its location.
 */
namespace Evdavia.NET.Publishing.Interfaces
{
    public interface IWebPublishPoint
    {
        string Location { set; get; }
    }
}
