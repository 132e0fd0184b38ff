namespace Sage.Fenrerix.Models
{
    using System;
    using Newtonsoft.Json;

    /// <summary>
    /// Represents the root element of a user.
    /// </summary>
    public class UserRootEntity : BaseEntity
    {
        #region Construction

        /// <summary>
        /// Default constructor.
        /// </summary>
        public UserRootEntity()
        {
            // A new UserEntity has no serialization flags set, so it serializes with no user
            // fields until its properties are assigned.
            User = new UserEntity();
        }

        /// <summary>
        /// Parameter constructor.
        /// </summary>
        public UserRootEntity(UserEntity user)
        {
            // A null user throws at construction, so the wrapper never serializes a null user
            // through this constructor.
            User = user ?? throw new ArgumentNullException("user");
        }

        #endregion

        #region Properties

        /// <summary>
        /// Gets or sets the user.
        /// </summary>
        [JsonProperty("user")]
        public UserEntity User { get; set; }

        #endregion
    }
}
