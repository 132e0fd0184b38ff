namespace Sage.Fenrerix.Common
{
    using System;
    using Newtonsoft.Json;

    /// <summary>
    /// Converts the bool to int.
    /// </summary>
    public class BoolConverter : JsonConverter
    {
        /// <summary>
        /// Writes the JSON of the converted bool.
        /// </summary>
        /// <param name="writer"></param>
        /// <param name="value"></param>
        /// <param name="serializer"></param>
        public override void WriteJson(JsonWriter writer, object value, JsonSerializer serializer)
        {
            // The service expects booleans as 1 or 0 rather than true or false.
            writer.WriteValue((bool)value ? 1 : 0);
        }

        /// <summary>
        /// Reads the JSON and converts.
        /// </summary>
        /// <param name="reader"></param>
        /// <param name="objectType"></param>
        /// <param name="existingValue"></param>
        /// <param name="serializer"></param>
        /// <returns></returns>
        public override object ReadJson(JsonReader reader, Type objectType, object existingValue, JsonSerializer serializer)
        {
            // Takes the token as a string, so the numbers 1 and 0, the strings "1" and "0", and
            // JSON true and false are all accepted. A null token makes reader.Value null and
            // throws.
            var val = reader.Value.ToString();
            // Only "1" and any casing of "true" read as true; every other value reads as false.
            return string.Equals(val, "1") || string.Equals(val, "true", StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        /// Checks to see if we can convert.
        /// </summary>
        /// <param name="objectType"></param>
        /// <returns></returns>
        public override bool CanConvert(Type objectType)
        {
            // Applies only to non-nullable bool, so bool? properties bypass this converter.
            return objectType == typeof(bool);
        }
    }
}
