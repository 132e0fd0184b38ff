/*
 * A splash screen that can be shown and closed, with status text and its colour.
 */
namespace Evdavia.NET.Integration.Interfaces
{
    public interface ISplashScreen
    {
        void Show();
        void Close();
        void Status(string Value);
        System.Drawing.Color StatusColor { get; set; }
    }
}
