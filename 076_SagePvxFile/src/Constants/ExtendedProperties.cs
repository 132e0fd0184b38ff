/*
 * Keys under which column precision, scale, key definition and extension text are stored.
 */
namespace Sage.Pvx.File.Constants
{
    public static class ExtendedProperties
    {
        public const string Precision = "Precision";
        public const string Scale = "Scale";
        public const string KeyDefinition = "KeyDefinition";
        public const string Extension = "Extension";
    }
}
