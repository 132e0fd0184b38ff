/*
 * Callback signature carrying the current sync step number.
 */
namespace Sage.Sync.Meldevik.DataTypes {
    public delegate void SyncStepsHandler(int lngCurStep);
}
