using Newtonsoft.Json;
using Sage.Fenrerix.Interfaces;
using Sage.Fenrerix.Models;
using System.Collections.Generic;
using System.Linq;
using System.Web;

namespace Sage.Fenrerix
{
    /// <summary>
    /// Query filter appended to a list or get route: ToString gives "?filter={json}&amp;expand=a,b",
    /// or an empty string when nothing was added.
    /// </summary>
    public class RequestFilter<TModel> : IRequestFilter<TModel> where TModel : BaseEntity
    {
        private readonly Dictionary<string, object> _filter = new Dictionary<string, object>();
        private readonly List<string> _expand = new List<string>();

        public void Add(string propertyName, string value) { _filter[propertyName] = value; }

        public void Add(string propertyName, params string[] values) { _filter[propertyName] = values; }

        public void AddRange(string propertyName, string fromValue, string toValue)
        {
            _filter[propertyName] = new Dictionary<string, string> { { "from", fromValue }, { "to", toValue } };
        }

        public void AddExpand(string propertyName) { _expand.Add(propertyName); }

        public void AddExpand(params string[] propertyNames) { _expand.AddRange(propertyNames); }

        public void Clear()
        {
            _filter.Clear();
            _expand.Clear();
        }

        public string this[string propertyName] { set { Add(propertyName, value); } }

        public override string ToString()
        {
            var parts = new List<string>();
            if (_filter.Count > 0)
                parts.Add("filter=" + HttpUtility.UrlEncode(JsonConvert.SerializeObject(_filter)));
            if (_expand.Count > 0)
                parts.Add("expand=" + string.Join(",", _expand.Distinct()));
            return parts.Count == 0 ? string.Empty : "?" + string.Join("&", parts);
        }
    }
}
