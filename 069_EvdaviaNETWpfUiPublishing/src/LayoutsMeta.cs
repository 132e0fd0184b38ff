/*
 * Pairs a layout's display name with a path; ManageLayoutsBackEnd always fills Path with an empty
 * string.
 */
namespace Evdavia.NET.WpfUi.Publishing
{
    public class LayoutsMeta
    {
        public string Name { get; set; }
        public string Path { get; set; }

        public LayoutsMeta(string name, string path)
        {
            this.Name = name;
            this.Path = path;
        }
    }
}
