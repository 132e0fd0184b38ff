/*
 * Declares asynchronous list, fetch, create, update and delete calls for quick invoice settings
 * keyed by a string setting id; Create and Update return a setting entity, while Delete yields a
 * Task with no result.
 */
using Sage.Fenrerix.Models;
using System.Collections.Generic;
using System.Net.Http;
using System.Threading.Tasks;

namespace Sage.Fenrerix.Interfaces
{
    public interface IQuickInvoiceSettings
    {
        Task<IEnumerable<QuickInvoiceSettingEntity>> All(IRequestFilter<QuickInvoiceSettingEntity> filter = null);

        Task<QuickInvoiceSettingEntity> Get(string settingId, IRequestFilter<QuickInvoiceSettingEntity> filter = null);

        Task<QuickInvoiceSettingEntity> Create(QuickInvoiceSettingEntity quickInvoiceSetting);

        Task<QuickInvoiceSettingEntity> Update(string settingId, QuickInvoiceSettingEntity quickInvoiceSetting);

        Task Delete(string settingId);
    }
}
