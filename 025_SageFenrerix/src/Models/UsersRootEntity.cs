namespace Sage.Fenrerix.Models
{
    using System.Collections.Generic;
    using Newtonsoft.Json;

    /// <summary>
    /// Represents the root element of a list of users.
    /// </summary>
    public class UsersRootEntity
    {
        #region Construction

        /// <summary>
        /// Default constructor.
        /// </summary>
        public UsersRootEntity()
        {
            // Starts with an empty list so the result is never null when the response has no users
            // array.
            Users = new List<UserEntity>();
        }

        #endregion

        #region Properties

        /// <summary>
        /// Gets or sets the list of users.
        /// </summary>
        [JsonProperty("users")]
        public List<UserEntity> Users { get; set; }

        /// <summary>
        /// Gets or sets the metadata.
        /// </summary>
        [JsonProperty("meta")]
        public MetaEntity MetaData { get; set; }

        #endregion
    }
}
