/*
 * Contract for a directory target: where to save, whether it is enabled, and which file.
 */
namespace Evdavia.NET.Publishing.Interfaces
{
    public interface IDirectoryPublishPoint
    {
        string Location { set; get; }
        bool isEnabled { set; get; }
        FileOutput FileDetails { set; get; }
    }
}
