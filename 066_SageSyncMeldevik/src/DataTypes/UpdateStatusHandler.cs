/*
 * Callback signature reporting step, sync type and status text.
 */
namespace Sage.Sync.Meldevik.DataTypes {
    public delegate void UpdateStatusHandler(int lngCurStep, int lngSyncType, string strStatus);
}
