using Sage.Sync.Meldevik.Implementations;
using Sage.Sync.Meldevik.Interfaces;

namespace Sage.Sync.Meldevik
{
    /// <summary>
    /// Hands out sync drivers; the driver class itself stays internal to this library.
    /// </summary>
    public static class SyncDriverFactory
    {
        public static ISyncDriver Create()
        {
            return new SyncDriver();
        }
    }
}
