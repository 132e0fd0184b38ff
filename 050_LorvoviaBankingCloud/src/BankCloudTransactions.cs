/*
 * Holds one downloaded batch of bank transactions, the account they came from, an end-of-data flag
 * and the ID of the last transaction appended.
 */
using Sage.BankingCloud.Client.Models;
using System.Collections.Generic;
using System.Linq;

namespace Lorvovia.BankingCloud
{
  public class BankCloudTransactions
  {
    public BankCloudTransactions()
    {
      Transactions = new List<BankTransaction>();
      // Starts true, so a result returned before any download reports that nothing more remains.
      TransactionEof = true;
    }
    public BankAccount Account { get; set; }
    public IList<BankTransaction> Transactions { get; set; }
    public bool TransactionEof { get; set; }

    public string LastTransactionId { get; private set; } = string.Empty;

    internal void AddRange(IEnumerable<BankTransaction> transactions)
    {
      if (transactions == null)
      {
        return;
      }

      foreach (var transaction in transactions)
      {
        Transactions.Add(transaction);
      }

      // Recomputed after every append from the list's final entry, and empty when the list is
      // empty.
      LastTransactionId = Transactions?.LastOrDefault()?.transactionId.ToString() ?? string.Empty;
    }
  }
}
