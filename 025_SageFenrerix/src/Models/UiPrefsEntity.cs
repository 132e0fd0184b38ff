/*
 * Holds a user's interface preferences, mapped to and from the JSON keys in each JsonProperty
 * attribute; UserEntity.UiPrefs has this type.
 */
namespace Sage.Fenrerix.Models
{
    using Newtonsoft.Json;

    /// <summary>
    /// Represents the user interface preferences of a user.
    /// </summary>
    public class UiPrefsEntity : BaseEntity
    {
        #region Properties

        [JsonProperty("entry_page")]
        public string EntryPage { get; set; }

        [JsonProperty("page_size")]
        public int PageSize { get; set; }

        [JsonProperty("report_export_type")]
        public string ReportExportType { get; set; }

        [JsonProperty("process_method")]
        public string ProcessMethod { get; set; }
        
        /// <summary>
        /// Typed object, so any JSON shape deserializes here.
        /// </summary>
        [JsonProperty("default_terminal")]
        public object DefaultTerminal { get; set; }

        #endregion
    }
}
