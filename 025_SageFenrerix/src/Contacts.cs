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
    /// Wraps the contacts routes; all calls go through the given client for signing and error
    /// checks.
    /// </summary>
    public class Contacts : IContacts
    {
        #region ctor
        public Contacts(IClient client)
        {
            _client = client ?? throw new ArgumentNullException(nameof(client));
        }
        #endregion

        #region
        private readonly IClient _client;
        #endregion

        #region IContacts
        /// <summary>
        /// The filter is appended as its string form; a null filter adds nothing. All pages are
        /// followed, so the whole set is loaded into memory before returning.
        /// </summary>
        public async Task<IEnumerable<ContactEntity>> All(IRequestFilter<ContactEntity> filter = null)
        {
            // start with the first page of results
            var root = await _client.SendAsync<ContactsRootEntity>("/v2/contacts" + filter, HttpMethod.Get);

            // initialize storage
            var rv = new List<ContactEntity>();

            // The next link is sent as a full url, which GetQualifiedUri accepts only when it
            // starts with BaseUrl.
            do
            {
                // add available records to the working set
                rv.AddRange(root.Contacts);
                // the result is a paginated object, so iterate through the pages until quota to ensure the whole data set is accounted for
                if (root.MetaData.Pagination.Links.Next == null)
                    break;

                // wait until the operation is complete to obtain the next page and continue the process
                root = await _client.SendAsync<ContactsRootEntity>(root.MetaData.Pagination.Links.Next.Href, HttpMethod.Get);
            } while (true);

            return rv;
        }

        /// <summary>
        /// The filter string is part of the format string, so any brace in it would be read as a
        /// placeholder and make the format fail.
        /// </summary>
        public async Task<ContactEntity> Get(string contactId, IRequestFilter<ContactEntity> filter = null)
        {
            if (string.IsNullOrEmpty(contactId))
                throw new ArgumentNullException(nameof(contactId));

            // assemble the target for information
            var path = string.Format("/v2/contacts/{0}" + filter, contactId);

            // obtain the record as requested
            var root = await _client.SendAsync<ContactRootEntity>(path, HttpMethod.Get);

            return root.Contact;
        }

        /// <summary>
        /// Returns the notes of one contact from a single request; later pages are not followed
        /// here.
        /// </summary>
        public async Task<List<NoteEntity>> Notes(string contactId, IRequestFilter<ContactEntity> filter = null)
        {
            if (string.IsNullOrEmpty(contactId))
                throw new ArgumentNullException(nameof(contactId));

            // assemble the target for information
            var path = string.Format("/v2/contacts/{0}/notes" + filter, contactId);

            // obtain the record as requested
            var root = await _client.SendAsync<NotesRootEntity>(path, HttpMethod.Get);

            return root.Notes;
        }

        public async Task<ContactEntity> Create(ContactEntity contact)
        {
            if (contact == null)
                throw new ArgumentNullException(nameof(contact));

            // The contact is wrapped in a root object because the API expects and returns it under
            // a named member.
            var roots = await _client.SendAsync<ContactRootEntity, ContactRootEntity>("/v2/contacts", HttpMethod.Post, new ContactRootEntity(contact));
            // acknowledge the data element that confirms the create operation
            return roots.Contact;
        }

        public async Task<ContactEntity> Update(string contactId, ContactEntity contact)
        {
            if (string.IsNullOrWhiteSpace(contactId))
                throw new ArgumentNullException(nameof(contactId));
            if (contact == null)
                throw new ArgumentNullException(nameof(contact));

            var roots = await _client.SendAsync<ContactRootEntity, ContactRootEntity>(string.Format("/v2/contacts/{0}", contactId), HttpMethod.Put, new ContactRootEntity(contact));
            // acknowledge the data element that confirms the update operation
            return roots.Contact;
        }

        public async Task Delete(string contactId)
        {
            if (string.IsNullOrWhiteSpace(contactId))
                throw new ArgumentNullException(nameof(contactId));

            await _client.SendAsync(string.Format("/v2/contacts/{0}", contactId), HttpMethod.Delete);
        }
        #endregion
    }
}
