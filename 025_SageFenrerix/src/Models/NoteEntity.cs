using System;
using System.Collections.Generic;
using Newtonsoft.Json;

namespace Sage.Fenrerix.Models
{
    /// <summary>
    /// A note kept on a contact.
    /// </summary>
    public class NoteEntity : BaseEntity
    {
        [JsonProperty("id")]
        public string Id { get; set; }

        [JsonProperty("contact_id")]
        public string ContactId { get; set; }

        [JsonProperty("note")]
        public string Note { get; set; }

        [JsonProperty("created_ts")]
        public int? CreatedTs { get; set; }

        [JsonProperty("modified_ts")]
        public int? ModifiedTs { get; set; }
    }

    /// <summary>
    /// Wraps one note under the JSON key "note".
    /// </summary>
    public class NoteRootEntity : BaseEntity
    {
        public NoteRootEntity()
        {
            Note = new NoteEntity();
        }

        public NoteRootEntity(NoteEntity note)
        {
            Note = note ?? throw new ArgumentNullException(nameof(note));
        }

        [JsonProperty("note")]
        public NoteEntity Note { get; set; }
    }

    /// <summary>
    /// A page of notes with its paging details.
    /// </summary>
    public class NotesRootEntity
    {
        public NotesRootEntity()
        {
            Notes = new List<NoteEntity>();
        }

        [JsonProperty("notes")]
        public List<NoteEntity> Notes { get; set; }

        [JsonProperty("meta")]
        public MetaEntity MetaData { get; set; }
    }
}
