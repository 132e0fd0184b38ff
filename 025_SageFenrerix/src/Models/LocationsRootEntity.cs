/*
 * Holds a page of locations under "locations" with pagination under "meta"; the list starts empty,
 * so a response lacking "locations" leaves it empty rather than null.
 */
using System.Collections.Generic;

using Newtonsoft.Json;

namespace Sage.Fenrerix.Models
{
    public class LocationsRootEntity
    {
        public LocationsRootEntity()
        {
            Locations = new List<LocationEntity>();
        }

        [JsonProperty("locations")]
        public List<LocationEntity> Locations { get; set; }

        [JsonProperty("meta")]
        public MetaEntity MetaData { get; set; }
    }
}
