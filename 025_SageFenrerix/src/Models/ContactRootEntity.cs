/*
 * Wraps one ContactEntity under the JSON key "contact"; both constructors leave Contact non-null,
 * the parameterless one with an empty contact whose fields are all unflagged.
 */
using System;

using Newtonsoft.Json;

namespace Sage.Fenrerix.Models
{
    public class ContactRootEntity : BaseEntity
    {
        public ContactRootEntity()
        {
            Contact = new ContactEntity();
        }

        public ContactRootEntity(ContactEntity contact)
        {
            Contact = contact ?? throw new ArgumentNullException(nameof(contact));
        }

        [JsonProperty("contact")]
        public ContactEntity Contact { get; set; }
    }
}
