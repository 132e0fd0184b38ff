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
    /// Wraps the notes routes in the same way as contacts.
    /// </summary>
    public class Notes : INotes
    {
        #region ctor
        public Notes(IClient client)
        {
            _client = client ?? throw new ArgumentNullException(nameof(client));
        }
        #endregion

        #region
        private readonly IClient _client;
        #endregion

        #region INotes
        /// <summary>
        /// Reads every page of notes; a null filter means no query is appended.
        /// </summary>
        public async Task<IEnumerable<NoteEntity>> All(IRequestFilter<NoteEntity> filter = null)
        {
            // start with the first page of results
            var root = await _client.SendAsync<NotesRootEntity>("/v2/notes" + filter, HttpMethod.Get);

            // initialize storage
            var rv = new List<NoteEntity>();

            do
            {
                // add available records to the working set
                rv.AddRange(root.Notes);

                // the result is a paginated object, so iterate through the pages until quota to ensure the whole data set is accounted for
                if (root.MetaData.Pagination.Links.Next == null)
                    break;

                // wait until the operation is complete to obtain the next page and continue the process
                root = await _client.SendAsync<NotesRootEntity>(root.MetaData.Pagination.Links.Next.Href, HttpMethod.Get);
            } while (true);

            return rv;
        }

        /// <summary>
        /// noteId is not checked here; a blank id gives the collection path, and a null id becomes
        /// an empty segment.
        /// </summary>
        public async Task<NoteEntity> Get(string noteId, IRequestFilter<NoteEntity> filter = null)
        {
            // assemble the target for information
            var path = string.Format("/v2/notes/{0}" + filter, noteId);

            // obtain the record as requested
            var root = await _client.SendAsync<NoteRootEntity>(path, HttpMethod.Get);

            return root.Note;
        }

        public async Task<NoteEntity> Create(NoteEntity note)
        {
            if (note == null)
                throw new ArgumentNullException(nameof(note));

            var roots = await _client.SendAsync<NoteRootEntity, NoteRootEntity>("/v2/notes", HttpMethod.Post, new NoteRootEntity(note));
            // acknowledge the data element that confirms the create operation
            return roots.Note;
        }

        public async Task<NoteEntity> Update(string noteId, NoteEntity note)
        {
            if (string.IsNullOrWhiteSpace(noteId))
                throw new ArgumentNullException(nameof(noteId));
            if (note == null)
                throw new ArgumentNullException(nameof(note));

            var roots = await _client.SendAsync<NoteRootEntity, NoteRootEntity>(string.Format("/v2/notes/{0}", noteId), HttpMethod.Put, new NoteRootEntity(note));
            // acknowledge the data element that confirms the update operation
            return roots.Note;
        }

        public async Task Delete(string noteId)
        {
            if (string.IsNullOrWhiteSpace(noteId))
                throw new ArgumentNullException(nameof(noteId));

            await _client.SendAsync(string.Format("/v2/notes/{0}", noteId), HttpMethod.Delete);
        }
        #endregion
    }
}
