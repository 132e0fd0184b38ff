using Newtonsoft.Json;

namespace Sage.Fenrerix.Models
{
    /// <summary>
    /// A file attached to a quick invoice, as the server reports it.
    /// </summary>
    public class FileEntity : BaseEntity
    {
        [JsonProperty("id")]
        public string Id { get; set; }

        [JsonProperty("name")]
        public string Name { get; set; }

        [JsonProperty("size")]
        public long Size { get; set; }

        [JsonProperty("created_ts")]
        public int? CreatedTs { get; set; }
    }

    /// <summary>
    /// Wraps one file under the JSON key "file".
    /// </summary>
    public class FileRootEntity : BaseEntity
    {
        [JsonProperty("file")]
        public FileEntity File { get; set; }
    }
}
