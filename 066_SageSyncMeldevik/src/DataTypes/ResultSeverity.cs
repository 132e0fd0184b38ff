/*
 * Sync result severity levels, ascending from None to Exception.
 */
namespace Sage.Sync.Meldevik.DataTypes {
    public enum ResultSeverity {
        None = 0,
        Warning = 1,
        Error = 2,
        Exception = 3,
    }
}
