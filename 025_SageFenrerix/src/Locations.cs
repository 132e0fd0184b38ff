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
    /// Wraps the locations routes in the same way as contacts.
    /// </summary>
    public class Locations : ILocations
    {
        #region ctor
        public Locations(IClient client)
        {
            _client = client ?? throw new ArgumentNullException(nameof(client));
        }
        #endregion

        #region
        private readonly IClient _client;
        #endregion

        #region ILocations
        public async Task<IEnumerable<LocationEntity>> All(IRequestFilter<LocationEntity> filter = null)
        {
            // start with the first page of results
            var root = await _client.SendAsync<LocationsRootEntity>("/v2/locations" + filter, HttpMethod.Get);

            // initialize storage
            var rv = new List<LocationEntity>();

            do
            {
                // add available records to the working set
                rv.AddRange(root.Locations);

                // the result is a paginated object, so iterate through the pages until quota to ensure the whole data set is accounted for
                if (root.MetaData.Pagination.Links.Next == null)
                    break;

                // wait until the operation is complete to obtain the next page and continue the process
                root = await _client.SendAsync<LocationsRootEntity>(root.MetaData.Pagination.Links.Next.Href, HttpMethod.Get);
            } while (true);

            return rv;
        }

        /// <summary>
        /// locationId is not checked, so a blank id sends a request to the collection path.
        /// </summary>
        public async Task<LocationEntity> Get(string locationId, IRequestFilter<LocationEntity> filter = null)
        {
            // assemble the target for information
            var path = string.Format("/v2/locations/{0}" + filter, locationId);

            // obtain the record as requested
            var root = await _client.SendAsync<LocationRootEntity>(path, HttpMethod.Get);

            return root.Location;
        }

        public async Task<LocationEntity> Create(LocationEntity location)
        {
            if (location == null)
                throw new ArgumentNullException(nameof(location));

            var roots = await _client.SendAsync<LocationRootEntity, LocationRootEntity>("/v2/locations", HttpMethod.Post, new LocationRootEntity(location));
            // acknowledge the data element that confirms the create operation
            return roots.Location;
        }

        public async Task<LocationEntity> Update(string locationId, LocationEntity location)
        {
            if (string.IsNullOrWhiteSpace(locationId))
                throw new ArgumentNullException(nameof(locationId));
            if (location == null)
                throw new ArgumentNullException(nameof(location));

            var roots = await _client.SendAsync<LocationRootEntity, LocationRootEntity>(string.Format("/v2/locations/{0}", locationId), HttpMethod.Put, new LocationRootEntity(location));
            // acknowledge the data element that confirms the update operation
            return roots.Location;
        }

        public async Task Delete(string locationId)
        {
            if (string.IsNullOrWhiteSpace(locationId))
                throw new ArgumentNullException(nameof(locationId));

            await _client.SendAsync(string.Format("/v2/locations/{0}", locationId), HttpMethod.Delete);
        }
        #endregion
    }
}
