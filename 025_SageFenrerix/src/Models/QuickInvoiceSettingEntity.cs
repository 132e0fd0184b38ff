using System;
using System.Collections.Generic;
using Newtonsoft.Json;

namespace Sage.Fenrerix.Models
{
    /// <summary>
    /// The quick invoice defaults of a location.
    /// </summary>
    public class QuickInvoiceSettingEntity : BaseEntity
    {
        [JsonProperty("id")]
        public string Id { get; set; }

        [JsonProperty("location_id")]
        public string LocationId { get; set; }

        [JsonProperty("item_header")]
        public string ItemHeader { get; set; }

        [JsonProperty("item_footer")]
        public string ItemFooter { get; set; }
    }

    /// <summary>
    /// Wraps one setting under the JSON key "quickinvoicesetting".
    /// </summary>
    public class QuickInvoiceSettingRootEntity : BaseEntity
    {
        public QuickInvoiceSettingRootEntity()
        {
            QuickInvoiceSetting = new QuickInvoiceSettingEntity();
        }

        public QuickInvoiceSettingRootEntity(QuickInvoiceSettingEntity quickInvoiceSetting)
        {
            QuickInvoiceSetting = quickInvoiceSetting ?? throw new ArgumentNullException(nameof(quickInvoiceSetting));
        }

        [JsonProperty("quickinvoicesetting")]
        public QuickInvoiceSettingEntity QuickInvoiceSetting { get; set; }
    }

    /// <summary>
    /// A page of quick invoice settings with its paging details.
    /// </summary>
    public class QuickInvoiceSettingsRootEntity
    {
        public QuickInvoiceSettingsRootEntity()
        {
            QuickInvoiceSettings = new List<QuickInvoiceSettingEntity>();
        }

        [JsonProperty("quickinvoicesettings")]
        public List<QuickInvoiceSettingEntity> QuickInvoiceSettings { get; set; }

        [JsonProperty("meta")]
        public MetaEntity MetaData { get; set; }
    }
}
