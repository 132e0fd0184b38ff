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
    /// Wraps the quick invoice routes, including the two-step create with file upload.
    /// </summary>
    public class QuickInvoices : IQuickInvoices
    {
        #region ctor
        public QuickInvoices(IClient client)
        {
            _client = client ?? throw new ArgumentNullException(nameof(client));
        }
        #endregion

        #region data members
        private readonly IClient _client;
        #endregion

        #region IQuickInvoices
        /// <summary>
        /// Reads every page of quick invoices and returns them together.
        /// </summary>
        public async Task<IEnumerable<QuickInvoiceEntity>> All(IRequestFilter<QuickInvoiceEntity> filter = null)
        {
            // start with the first page of results
            var root = await _client.SendAsync<QuickInvoicesRootEntity>("/v2/quickinvoices" + filter, HttpMethod.Get);

            // initialize storage
            var rv = new List<QuickInvoiceEntity>();

            do
            {
                // add available records to the working set
                rv.AddRange(root.QuickInvoices);

                // the result is a paginated object, so iterate through the pages until quota to ensure the whole data set is accounted for
                if (root.MetaData.Pagination.Links.Next == null)
                    break;

                // wait until the operation is complete to obtain the next page and continue the process
                root = await _client.SendAsync<QuickInvoicesRootEntity>(root.MetaData.Pagination.Links.Next.Href, HttpMethod.Get);
            } while (true);

            return rv;
        }

        public async Task<QuickInvoiceEntity> Get(string quickInvoiceId, IRequestFilter<QuickInvoiceEntity> filter = null)
        {
            // assemble the target for information
            var path = string.Format("/v2/quickinvoices/{0}" + filter, quickInvoiceId);

            // obtain the record as requested
            var root = await _client.SendAsync<QuickInvoiceRootEntity>(path, HttpMethod.Get);

            return root.QuickInvoice;
        }

        /// <summary>
        /// With files and items needing encoding, the invoice is created first with email off, then
        /// files are uploaded one by one, then the email is resent, so the email is never sent
        /// before its attachments.
        /// </summary>
        public async Task<QuickInvoiceEntity> Create(QuickInvoiceEntity quickInvoice)
        {
            if (quickInvoice == null)
                throw new ArgumentNullException(nameof(quickInvoice));

            // ensure the state of the payload
            Utility.ValidateItems(quickInvoice.ItemList);

            // if the request doesn't have files in it, or doesn't have any need of being encoded, then send the request via standard means
            if (quickInvoice.Files.Count == 0 || !Utility.RequiresEncoding(quickInvoice.ItemList))
                return (await _client.SendAsync<QuickInvoiceRootEntity>("/v2/quickinvoices", HttpMethod.Post, quickInvoice.GetContent())).QuickInvoice;

            // the payload needs to handle some special cases involving encoding, so jump to an alternative method
            Utility.ValidateFiles(quickInvoice.Files);

            // initialize bookkeeping
            var sendState = quickInvoice.SendEmail;

            // preserve, for post-processing, a copy of the files in the request
            var files = new List<string>(quickInvoice.Files);

            // the Files object isn't part of the create request, so remove it
            quickInvoice.Files.Clear();
            // The email is held back here; the caller's wish is kept in sendState and applied
            // after the uploads.
            quickInvoice.SendEmail = false;

            // submit the request
            var rootWork = await _client.SendAsync<QuickInvoiceRootEntity>("/v2/quickinvoices", HttpMethod.Post, quickInvoice.GetContent());

            // A failed upload deletes the new invoice so no half-finished invoice is left; the
            // upload error is then rethrown.
            try
            {
                // upload the files one by one after the work is complete.
                foreach (var file in files) 
                    await this[rootWork.QuickInvoice.Id].Files.Add(file);
            }
            catch
            {
                // the process failed, so remove the partial request
                await Delete(rootWork.QuickInvoice.Id);
                // If the delete itself throws, that exception replaces the upload error.
                throw;
            }

            // apply the intention
            if (sendState)
                try
                {
                    // ask the server to resend the email
                    var emailResult = await ResendEmail(rootWork.QuickInvoice.Id);
                    // adjust our response to reflect the state of success of the email fire and forget
                    rootWork.QuickInvoice.SendEmail = emailResult.Success;
                }
                catch
                {
                    // exclude any issues around sending the email with this operation, except indicating not to expect a success message in the response
                    rootWork.QuickInvoice.SendEmail = false;
                }

            // SendEmail in the result reports whether the resend worked, not what the caller asked
            // for.
            return rootWork.QuickInvoice;
        }

        public async Task<QuickInvoiceEntity> Update(string quickInvoiceId, QuickInvoiceEntity quickInvoice)
        {
            if (string.IsNullOrWhiteSpace(quickInvoiceId))
                throw new ArgumentNullException(nameof(quickInvoiceId));
            if (quickInvoice == null)
                throw new ArgumentNullException(nameof(quickInvoice));

            var roots = await _client.SendAsync<QuickInvoiceRootEntity, QuickInvoiceRootEntity>(string.Format("/v2/quickinvoices/{0}", quickInvoiceId), HttpMethod.Put, new QuickInvoiceRootEntity(quickInvoice));
            // acknowledge the data element that confirms the update operation
            return roots.QuickInvoice;
        }

        public async Task Delete(string quickInvoiceId)
        {
            if (string.IsNullOrWhiteSpace(quickInvoiceId))
                throw new ArgumentNullException(nameof(quickInvoiceId));

            await _client.SendAsync(string.Format("/v2/quickinvoices/{0}", quickInvoiceId), HttpMethod.Delete);
        }

        /// <summary>
        /// Asks the server to send the invoice email again; the result reports whether it was
        /// accepted.
        /// </summary>
        public async Task<QuickInvoiceEmailResponseEntity> ResendEmail(string quickInvoiceId)
        {
            if (string.IsNullOrWhiteSpace(quickInvoiceId))
                throw new ArgumentNullException(nameof(quickInvoiceId));

            var roots = await _client.SendAsync<QuickInvoiceEmailResponseRootEntity>(string.Format("/v2/quickinvoices/{0}/resend", quickInvoiceId), HttpMethod.Post);
            // acknowledge the data element that confirms the email scheduling process
            return roots.QuickInvoiceEmailResponse;
        }

        /// <summary>
        /// No request is made here; the id is checked only when the handle is built.
        /// </summary>
        public IQuickInvoice this[string quickInvoiceId]
        {
            get { return new QuickInvoice(_client, quickInvoiceId); }
        }
        #endregion
    }
}
