/*
 * Models hypermedia links: HrefEntity wraps one "href" string, and the link groups for general,
 * note and file records each hold HrefEntity values under JSON names such as "self" and "for".
 */
using Newtonsoft.Json;

namespace Sage.Fenrerix.Models
{
    public class HrefEntity
    {
        [JsonProperty("href")]
        public string Href { get; set; }
    }

    public class LinksEntity : BaseEntity
    {
        [JsonProperty("self")]
        public HrefEntity Self { get; set; }
    }

    public class NoteLinksEntity : BaseEntity
    {
        [JsonProperty("self")]
        public HrefEntity Self { get; set; }

        [JsonProperty("for")]
        public HrefEntity For { get; set; }
    }

    public class FileLinksEntity : BaseEntity
    {
        [JsonProperty("self")]
        public HrefEntity Self { get; set; }

        [JsonProperty("attachment")]
        public HrefEntity Attachment { get; set; }

        /// <summary>
        /// Parent reads and writes the JSON key "for", the same key NoteLinksEntity exposes as For.
        /// </summary>
        [JsonProperty("for")]
        public HrefEntity Parent { get; set; }
    }
}
