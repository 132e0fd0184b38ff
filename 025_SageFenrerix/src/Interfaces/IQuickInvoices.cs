/*
 * Declares asynchronous create, read, update and delete calls for quick invoices keyed by a string
 * id, plus an email resend and an indexer for per-invoice access.
 */
using Sage.Fenrerix.Models;
using System.Collections.Generic;
using System.Net.Http;
using System.Threading.Tasks;

namespace Sage.Fenrerix.Interfaces
{
    public interface IQuickInvoices
    {
        Task<IEnumerable<QuickInvoiceEntity>> All(IRequestFilter<QuickInvoiceEntity> filter = null);

        Task<QuickInvoiceEntity> Get(string quickInvoiceId, IRequestFilter<QuickInvoiceEntity> filter = null);

        Task<QuickInvoiceEntity> Create(QuickInvoiceEntity quickInvoice);

        Task<QuickInvoiceEntity> Update(string quickInvoiceId, QuickInvoiceEntity quickInvoice);

        Task Delete(string quickInvoiceId);

        /// <summary>
        /// Returns a separate response entity rather than the invoice itself.
        /// </summary>
        Task<QuickInvoiceEmailResponseEntity> ResendEmail(string quickInvoiceId);

        /// <summary>
        /// Gives a handle for one invoice, whose Files property reaches that invoice's attachments.
        /// </summary>
        IQuickInvoice this[string quickInvoiceId] { get; }
    }
}
