// 暂时实现类
namespace Evdavia.NET.WPFUI.Metro
{
    /// <summary>
    /// Has no members beyond an empty parameterless constructor.
    /// </summary>
    public class MetroPlaceholder
    {
        public MetroPlaceholder()
        {
        }
    }
}
