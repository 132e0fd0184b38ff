/*
 * Holds one report file's path together with the keyword text taken from it.
 */
namespace Crystal.Utility
{
    public class FileKeywords
    {
        public string FileName { get; set; }

        public string Keywords { get; set; }
    }
}
