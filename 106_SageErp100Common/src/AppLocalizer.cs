using DevExpress.XtraEditors.Controls;

namespace Sage.Erp100.Common
{
    /// <summary>
    /// Class to handle localization of application dialogs.
    /// </summary>
    public class AppLocalizer : Localizer
    {
        /// <summary>
        /// Translate a message id to a string.
        /// </summary>
        /// <param name="id">
        /// The translation id to lookup.
        /// </param>
        /// <returns>
        /// A string from our translation table or the base class translation table.
        /// </returns>
        public override string GetLocalizedString(StringId id)
        {
            // Only the tab close-button text is overridden; every other id falls through to the
            // DevExpress default table.
            switch (id)
            {
                case StringId.XtraTabClientCloseForm :
                    return "Close tab";
                default :
                    return base.GetLocalizedString(id);
            }
        }
    }
}
