using Sage.Fenrerix.Common;
using Sage.Fenrerix.Interfaces;
using Sage.Fenrerix.Models;
using System;
using System.Net.Http;
using System.Net.Http.Headers;
using System.IO;
using System.Threading.Tasks;

namespace Sage.Fenrerix
{
    /// <summary>
    /// Files attached to one quick invoice; the id is fixed at construction and must not be empty.
    /// </summary>
    public class QuickInvoiceFiles : IQuickInvoiceFiles
    {
        #region ctor
        public QuickInvoiceFiles(IClient client, string quickInvoiceId)
        {
            _client = client ?? throw new ArgumentNullException(nameof(client));
            if (string.IsNullOrEmpty(quickInvoiceId))
                throw new ArgumentNullException(nameof(quickInvoiceId));

            QuickInvoiceId = quickInvoiceId;
        }
        #endregion

        #region data members
        private readonly IClient _client;
        #endregion

        #region IQuickInvoiceFiles
        public string QuickInvoiceId { get; }

        /// <summary>
        /// The file is read whole into memory and always labelled as PDF, whatever its extension.
        /// </summary>
        public async Task<FileEntity> Add(string documentFileName)
        {
            Utility.ValidateFile(documentFileName);

            // initialize a mime encoded stream for attaching a file
            var content = new MultipartFormDataContent();

            // initialize a stream to buffer the document file content
            var stream = new ByteArrayContent(File.ReadAllBytes(documentFileName));

            // insert the header element necessary for defining the nature of the stream
            stream.Headers.ContentType = new MediaTypeHeaderValue("application/pdf");

            // embed the stream in the encoding as a file and commit the stream
            content.Add(stream, "file[file]", documentFileName);

            // The multipart content is handed to the request, which disposes it once the send
            // completes.
            var roots = await _client.SendAsync<FileRootEntity>(string.Format("/v2/quickinvoices/{0}/files", QuickInvoiceId), HttpMethod.Post, content);
            // the file member contains valuable details about the result
            return roots.File;
        }

        public async Task Delete(string fileId)
        {
            if (string.IsNullOrWhiteSpace(fileId))
                throw new ArgumentNullException(nameof(fileId));

            await _client.SendAsync(string.Format("/v2/quickinvoices/{0}/files/{1}", QuickInvoiceId, fileId), HttpMethod.Delete);
        }
        #endregion
    }
}
