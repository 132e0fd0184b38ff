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
    /// Reads transactions; the API offers no writes for them.
    /// </summary>
    public class Transactions : ITransactions
    {
        public Transactions(IClient client)
        {
            _client = client ?? throw new ArgumentNullException(nameof(client));
        }

        private readonly IClient _client;

        public async Task<IEnumerable<TransactionEntity>> All(IRequestFilter<TransactionEntity> filter = null)
        {
            var root = await _client.SendAsync<TransactionsRootEntity>(Routes.TransactionsGet + filter, HttpMethod.Get);
            var rv = new List<TransactionEntity>();
            do
            {
                rv.AddRange(root.Transactions);
                if (root.MetaData.Pagination.Links.Next == null)
                    break;
                root = await _client.SendAsync<TransactionsRootEntity>(root.MetaData.Pagination.Links.Next.Href, HttpMethod.Get);
            } while (true);
            return rv;
        }

        public async Task<TransactionEntity> Get(string transactionId, IRequestFilter<TransactionEntity> filter = null)
        {
            return (await _client.SendAsync<TransactionRootEntity>(string.Format(Routes.TransactionGet + filter, transactionId), HttpMethod.Get)).Transaction;
        }
    }
}
