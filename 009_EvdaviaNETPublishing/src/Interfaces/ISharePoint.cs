/*
 * Contract for a SharePoint target: a location and its XML form.
 */
namespace Evdavia.NET.Publishing.Interfaces
{
    public interface ISharePoint
    {
        string Location { set; get; }
        string XML { get; }
    }
}
