/*
 * Models the pagination block of list responses: MetaEntity.Pagination holds the counts and a
 * MetaLinksEntity whose self, next and last entries are HrefEntity links.
 */
using Newtonsoft.Json;

namespace Sage.Fenrerix.Models
{
    public class MetaLinksEntity
    {
        [JsonProperty("self")]
        public HrefEntity Self { get; set; }
        [JsonProperty("next")]
        public HrefEntity Next { get; set; }
        [JsonProperty("last")]
        public HrefEntity Last { get; set; }
    }

    public class MetaPaginationEntity
    {
        [JsonProperty("links")]
        public MetaLinksEntity Links { get; set; }
        /// <summary>
        /// These keys are camelCase, unlike the snake_case names on the record models, and each
        /// count stays 0 when its key is absent.
        /// </summary>
        [JsonProperty("totalCount")]
        public int TotalCount { get; set; }
        [JsonProperty("pageCount")]
        public int PageCount { get; set; }
        [JsonProperty("currentPage")]
        public int CurrentPage { get; set; }
        [JsonProperty("perPage")]
        public int PerPage { get; set; }
    }

    public class MetaEntity
    {
        [JsonProperty("pagination")]
        public MetaPaginationEntity Pagination { get; set; }
    }
}
