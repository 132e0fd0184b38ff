/*
 * Wraps one TransactionEntity under the JSON key "transaction". The parameterless constructor
 * supplies an empty one, and the other constructor rejects null with ArgumentNullException.
 */
using Newtonsoft.Json;
using System;

namespace Sage.Fenrerix.Models
{
    public class TransactionRootEntity : BaseEntity
    {
        public TransactionRootEntity()
        {
            Transaction = new TransactionEntity();
        }

        public TransactionRootEntity(TransactionEntity transaction)
        {
            Transaction = transaction ?? throw new ArgumentNullException(nameof(transaction));
        }

        [JsonProperty("transaction")]
        public TransactionEntity Transaction { get; set; }
    }
}
