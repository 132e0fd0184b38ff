/*
 * Handler signature for write notifications, receiving the sender and an OnWriteEventArgs with the
 * text.
 */
namespace Sage.Lambda.Delegates
{
    public delegate void OnWrite(object sender, OnWriteEventArgs e);
}
