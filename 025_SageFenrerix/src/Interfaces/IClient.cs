/*
 * Declares a disposable HTTP client contract for a REST API: a base URL, request authentication,
 * four SendAsync overloads that differ in whether a body is sent and a typed result returned,
 * credential properties, and one property per resource area, each typed by its own interface.
 */
using System;
using System.Net.Http;
using System.Threading.Tasks;

namespace Sage.Fenrerix.Interfaces
{
    public interface IClient : IDisposable
    {
        string BaseUrl { get; }

        void AuthenticateRequest(HttpRequestMessage request);

        Task SendAsync(string address, HttpMethod httpMethod);

        Task<TOut> SendAsync<TOut>(string address,
            HttpMethod httpMethod)
            where TOut : class;

        Task<TOut> SendAsync<TOut>(string address,
            HttpMethod httpMethod,
            HttpContent content)
            where TOut : class;

        /// <summary>
        /// Both type parameters must be reference types; the body is given as a typed value rather
        /// than as prepared HttpContent.
        /// </summary>
        Task<TOut> SendAsync<TIn, TOut>(string address,
            HttpMethod httpMethod,
            TIn value)
            where TOut : class
            where TIn : class;

        int PreflightCheck();

        string DeveloperId { get; }
        string UserApiKey { get; set; }
        string UserId { get; set; }

        // Entry point for the API resources
        IUsers Users { get; }
        IQuickInvoices QuickInvoices { get; }
        IContacts Contacts { get; }
        ILocations Locations { get; }
        ITransactions Transactions { get; }
    }
}
