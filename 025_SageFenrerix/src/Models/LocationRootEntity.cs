/*
 * Wraps one LocationEntity under the JSON key "location"; both constructors leave Location
 * non-null, the parameterless one with an empty location whose fields are all unflagged.
 */
using Newtonsoft.Json;
using System;

namespace Sage.Fenrerix.Models
{
    public class LocationRootEntity : BaseEntity
    {
        public LocationRootEntity()
        {
            Location = new LocationEntity();
        }

        public LocationRootEntity(LocationEntity location)
        {
            Location = location ?? throw new ArgumentNullException(nameof(location));
        }

        [JsonProperty("location")]
        public LocationEntity Location { get; set; }
    }
}
