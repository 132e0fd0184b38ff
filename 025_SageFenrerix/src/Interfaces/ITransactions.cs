/*
 * Transactions can only be read through this contract: listing with an optional filter and
 * fetching by id are declared, with no create, update or delete.
 */
using Sage.Fenrerix.Models;
using System.Collections.Generic;
using System.Net.Http;
using System.Threading.Tasks;

namespace Sage.Fenrerix.Interfaces
{
    public interface ITransactions
    {
        Task<IEnumerable<TransactionEntity>> All(IRequestFilter<TransactionEntity> filter = null);

        Task<TransactionEntity> Get(string transactionId, IRequestFilter<TransactionEntity> filter = null);
    }
}
