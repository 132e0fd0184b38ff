namespace Evdavia.NET.ReportTreeInterfaces
{
	/// This is the public interface that TreeEntity classes should define.
    public interface ITreeEntity : IEntityObject
    {
        TreeEntityCollection Children { get; set; }
        /// <summary>
        /// Adding a child is expected to set the child's Parent as well.
        /// </summary>
        void AddChild(ITreeEntity child);

        void ClearParent();
        }
}
