/*
 * Declares user operations: list with an optional filter, create, fetch, update and delete by id,
 * plus Me, which takes no id, and GenerateApiKey, which yields the key as a string.
 */
using Sage.Fenrerix.Models;
using System.Collections.Generic;
using System.Net.Http;
using System.Threading.Tasks;

namespace Sage.Fenrerix.Interfaces
{
    public interface IUsers
    {
        Task<IEnumerable<UserEntity>> All(IRequestFilter<UserEntity> filter = null);

        Task<UserEntity> Create(UserEntity user);

        Task Delete(string userId);

        Task<string> GenerateApiKey(string userId);

        /// <summary>
        /// Unlike Get on the other resources, this one takes no filter.
        /// </summary>
        Task<UserEntity> Get(string userId);

        Task<UserEntity> Me();

        Task<UserEntity> Update(string userId, UserEntity user);
    }
}
