/*
 * Row edit states; Invalid is zero, so an unset RowState reads as Invalid.
 */
namespace Sage.Pvx.File.Enums {
    public enum RowState {
        Invalid,
        Unmodified,
        Modified,
        Deleted
    }
}
