/*
 * Declares asynchronous list, fetch, create, update and delete operations on locations keyed by a
 * string id; only the list and fetch calls accept a filter, and it is optional.
 */
using Sage.Fenrerix.Models;
using System.Collections.Generic;
using System.Net.Http;
using System.Threading.Tasks;

namespace Sage.Fenrerix.Interfaces
{
    public interface ILocations
    {
        Task<IEnumerable<LocationEntity>> All(IRequestFilter<LocationEntity> filter = null);

        Task<LocationEntity> Get(string locationId, IRequestFilter<LocationEntity> filter = null);

        Task<LocationEntity> Create(LocationEntity location);

        Task<LocationEntity> Update(string locationId, LocationEntity location);

        Task Delete(string locationId);
    }
}
