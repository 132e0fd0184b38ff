/*
 * Declares asynchronous list, fetch, create, update and delete operations on contacts, each keyed
 * by a string contact id, plus a call that lists a contact's notes; listing and fetching accept a
 * filter that defaults to null.
 */
using Sage.Fenrerix.Models;
using System.Collections.Generic;
using System.Net.Http;
using System.Threading.Tasks;

namespace Sage.Fenrerix.Interfaces
{
    public interface IContacts
    {
        Task<IEnumerable<ContactEntity>> All(IRequestFilter<ContactEntity> filter = null);

        Task<ContactEntity> Get(string contactId, IRequestFilter<ContactEntity> filter = null);

        Task<ContactEntity> Create(ContactEntity contact);

        Task<List<NoteEntity>> Notes(
            string contactId,
            IRequestFilter<ContactEntity> filter = null);

        Task<ContactEntity> Update(string contactId, ContactEntity contact);

        Task Delete(string contactId);
    }
}
