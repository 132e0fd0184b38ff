/*
 * Collects filter conditions and expansions for a request on one entity type, limited to
 * BaseEntity subclasses.
 */
using Sage.Fenrerix.Models;
using System.Net.Http;

namespace Sage.Fenrerix.Interfaces
{
    public interface IRequestFilter<TModel> where TModel : BaseEntity
    {
        void Add(string propertyName, string value);

        void Add(string propertyName, params string[] values);

        void AddRange(string propertyName, string fromValue, string toValue);

        void AddExpand(string propertyName);

        void AddExpand(params string[] propertyNames);

        void Clear();

        /// <summary>
        /// Write-only indexer: a value can be set by property name but cannot be read back through
        /// this interface.
        /// </summary>
        string this[string propertyName] { set; }
    }
}
