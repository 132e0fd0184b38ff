/*
 * Declares a four-state prenote status enum and string constants that name the DD sync data types.
 */
namespace COMLib.DataTypes
{
  #region Enumerations

  /// <summary>
  /// Members get implicit integer values 0 to 3 in declaration order, so reordering them changes
  /// their numeric values.
  /// </summary>
  public enum PrenoteStatus
  {
    NotSent,
    Pending,
    Approved,
    Rejected
  }

  #endregion

  public static class SyncDataTypes
  {
    /// <summary>
    /// Codes are strings, not numbers, so callers compare them as text.
    /// </summary>
    public const string DD_PRENOTES = "-21012";
    public const string DD_PRENOTE_STATUS = "-21013";
    public const string DD_PAYCHECKS = "-21014";
    public const string DD_PAYCHECK_STATUS = "-21015";
    public const string DD_FEES_IMPORT = "-21017";
    public const string DD_UPDATE_STATUS = "-21019";
    public const string DD_UPDATE_CLIENT_STATUS = "-21020";
  }
}
