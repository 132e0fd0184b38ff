using Sage.Fenrerix.Common;
using Sage.Fenrerix.Interfaces;
using Sage.Fenrerix.Models;
using System;
using System.Collections.Generic;
using System.Net.Http;
using System.Threading.Tasks;

namespace Sage.Fenrerix
{
    /// <summary>
    /// Wraps the quick invoice settings routes in the same way as notes.
    /// </summary>
    public class QuickInvoiceSettings : IQuickInvoiceSettings
    {
        public QuickInvoiceSettings(IClient client)
        {
            _client = client ?? throw new ArgumentNullException(nameof(client));
        }

        private readonly IClient _client;

        public async Task<IEnumerable<QuickInvoiceSettingEntity>> All(IRequestFilter<QuickInvoiceSettingEntity> filter = null)
        {
            var root = await _client.SendAsync<QuickInvoiceSettingsRootEntity>(Routes.QuickInvoiceSettingsGet + filter, HttpMethod.Get);
            var rv = new List<QuickInvoiceSettingEntity>();
            do
            {
                rv.AddRange(root.QuickInvoiceSettings);
                if (root.MetaData.Pagination.Links.Next == null)
                    break;
                root = await _client.SendAsync<QuickInvoiceSettingsRootEntity>(root.MetaData.Pagination.Links.Next.Href, HttpMethod.Get);
            } while (true);
            return rv;
        }

        public async Task<QuickInvoiceSettingEntity> Get(string settingId, IRequestFilter<QuickInvoiceSettingEntity> filter = null)
        {
            return (await _client.SendAsync<QuickInvoiceSettingRootEntity>(string.Format(Routes.QuickInvoiceSettingGet + filter, settingId), HttpMethod.Get)).QuickInvoiceSetting;
        }

        public async Task<QuickInvoiceSettingEntity> Create(QuickInvoiceSettingEntity quickInvoiceSetting)
        {
            if (quickInvoiceSetting == null)
                throw new ArgumentNullException(nameof(quickInvoiceSetting));
            return (await _client.SendAsync<QuickInvoiceSettingRootEntity, QuickInvoiceSettingRootEntity>(Routes.QuickInvoiceSettingCreate, HttpMethod.Post, new QuickInvoiceSettingRootEntity(quickInvoiceSetting))).QuickInvoiceSetting;
        }

        public async Task<QuickInvoiceSettingEntity> Update(string settingId, QuickInvoiceSettingEntity quickInvoiceSetting)
        {
            if (string.IsNullOrWhiteSpace(settingId))
                throw new ArgumentNullException(nameof(settingId));
            if (quickInvoiceSetting == null)
                throw new ArgumentNullException(nameof(quickInvoiceSetting));
            return (await _client.SendAsync<QuickInvoiceSettingRootEntity, QuickInvoiceSettingRootEntity>(string.Format(Routes.QuickInvoiceSettingUpdate, settingId), HttpMethod.Put, new QuickInvoiceSettingRootEntity(quickInvoiceSetting))).QuickInvoiceSetting;
        }

        public async Task Delete(string settingId)
        {
            if (string.IsNullOrWhiteSpace(settingId))
                throw new ArgumentNullException(nameof(settingId));
            await _client.SendAsync(string.Format(Routes.QuickInvoiceSettingDelete, settingId), HttpMethod.Delete);
        }
    }
}
