/*
 * Gives each model a ToString that renders the object as indented JSON through Json.NET, omitting
 * null properties and applying any ShouldSerialize methods a subclass defines.
 */
using Newtonsoft.Json;
using System.IO;
using System.Text;

namespace Sage.Fenrerix.Models
{
    public abstract class BaseEntity
    {
        public override string ToString()
        {
            var serializer = new JsonSerializer
            {
                NullValueHandling = NullValueHandling.Ignore,
                Formatting = Formatting.Indented
            };

            using (var ms = new MemoryStream())
            {
                using (var sw = new StreamWriter(ms))
                {
                    using (var writer = new JsonTextWriter(sw))
                    {
                        serializer.Serialize(writer, this);
                        // Flushing pushes both the JSON writer's and the StreamWriter's buffers
                        // into the MemoryStream; without it ms.ToArray could return truncated or
                        // empty text.
                        writer.Flush();
                        return UTF8Encoding.UTF8.GetString(ms.ToArray());
                    }
                }
            }
        }
    }
}
