// Stands in for the bank-feed service's client library: the data the service answers with, as JSON.
using System.Collections.Generic;

namespace Sage.BankingCloud.Client.Models
{
    public class BankAccount
    {
        public string bankAccountId { get; set; }
        public string accountName { get; set; }
        public string dataProvider { get; set; }
        public string status { get; set; }
        public bool authAlwaysRequired { get; set; }
    }

    public class BankTransaction
    {
        public int transactionId { get; set; }
        public string date { get; set; }
        public decimal amount { get; set; }
        public string description { get; set; }
    }

    public class Company
    {
        public string companyId { get; set; }
        public string name { get; set; }
    }

    public class Organisation
    {
        public string organisationId { get; set; }
        public string name { get; set; }
    }

    /// <summary>One page of a list; next is empty on the last page.</summary>
    public class PagedList<T>
    {
        public List<T> items { get; set; } = new List<T>();
        public string next { get; set; }
    }

    public class BankTransactionList
    {
        public List<BankTransaction> transactions { get; set; } = new List<BankTransaction>();
        public string next { get; set; }
    }

    public class BankTransactions
    {
        public BankTransactionList bankTransactionList { get; set; } = new BankTransactionList();
    }
}
