/*
 * Pairs one quick invoice id with a shared client so that invoice's files can be reached; each
 * read of Files builds a new handler over the same client and id.
 */
using Sage.Fenrerix.Interfaces;
using System;

namespace Sage.Fenrerix
{
    public class QuickInvoice : IQuickInvoice
    {
        #region ctor
        public QuickInvoice(IClient client, string quickInvoiceId)
        {
            _client = client ?? throw new ArgumentNullException(nameof(client));
            // Only null or empty ids are rejected here; an id of spaces passes, unlike the
            // whitespace checks in the collection's methods.
            if (string.IsNullOrEmpty(quickInvoiceId))
                throw new ArgumentNullException(nameof(quickInvoiceId));

            QuickInvoiceId = quickInvoiceId;
        }
        #endregion

        #region data members
        private readonly IClient _client;
        #endregion

        #region IQuickInvoice
        public string QuickInvoiceId { get; }

        public IQuickInvoiceFiles Files
        {
            get { return new QuickInvoiceFiles(_client, QuickInvoiceId); }
        }
        #endregion
    }
}
