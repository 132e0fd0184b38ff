/*
 * Holds a page of contacts under "contacts" with pagination under "meta"; the list starts empty,
 * so a response lacking "contacts" leaves it empty rather than null.
 */
using System.Collections.Generic;

using Newtonsoft.Json;

namespace Sage.Fenrerix.Models
{
    public class ContactsRootEntity
    {
        public ContactsRootEntity()
        {
            Contacts = new List<ContactEntity>();
        }

        [JsonProperty("contacts")]
        public List<ContactEntity> Contacts { get; set; }

        [JsonProperty("meta")]
        public MetaEntity MetaData { get; set; }
    }
}
