/*
 * Two-valued outcome of a sync call; zero means success.
 */
namespace Sage.Sync.Meldevik.DataTypes {
    public enum ResultStatus {
        Success = 0,
        Fail = 1,
    }
}
