/*
 * Declares the same asynchronous create, read, update and delete contract for notes, with an
 * optional NoteEntity filter on list and fetch.
 */
using Sage.Fenrerix.Models;
using System.Collections.Generic;
using System.Net.Http;
using System.Threading.Tasks;

namespace Sage.Fenrerix.Interfaces
{
    public interface INotes
    {
        Task<IEnumerable<NoteEntity>> All(IRequestFilter<NoteEntity> filter = null);

        Task<NoteEntity> Get(string noteId, IRequestFilter<NoteEntity> filter = null);

        Task<NoteEntity> Create(NoteEntity note);

        Task<NoteEntity> Update(string noteId, NoteEntity note);

        Task Delete(string noteId);
    }
}
