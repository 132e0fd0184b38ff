/*
 * Shared message text for errors about an invalid file handle.
 */
namespace Sage.Pvx.File
{
    public static class Messages
    {
        public const string InvalidHandle = "File handle is invalid.";
    }
}
