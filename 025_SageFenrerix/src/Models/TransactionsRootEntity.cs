namespace Sage.Fenrerix.Models
{
    using System.Collections.Generic;
    using Newtonsoft.Json;

    /// <summary>
    /// Represents a list of transactions from the API.
    /// </summary>
    public class TransactionsRootEntity
    {
        #region Construction

        /// <summary>
        /// Default constructor.
        /// </summary>
        public TransactionsRootEntity()
        {
            // Starts with an empty list so callers can enumerate without a null check;
            // deserialization replaces or fills it.
            Transactions = new List<TransactionEntity>();
        }

        #endregion

        #region Properties

        /// <summary>
        /// Gets or sets the list of transactions.
        /// </summary>
        [JsonProperty("transactions")]
        public List<TransactionEntity> Transactions { get; set; }

        /// <summary>
        /// Gets or sets the metadata for this list of transactions.
        /// </summary>
        [JsonProperty("meta")]
        public MetaEntity MetaData { get; set; }

        #endregion
    }
}
