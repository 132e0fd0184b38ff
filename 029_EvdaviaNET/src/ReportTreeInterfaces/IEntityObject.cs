namespace Evdavia.NET.ReportTreeInterfaces
{
	/// This is the public interface that Entity classes should define.
    public interface IEntityObject
    {
        /// <summary>
        /// ID is the key that entity collections use to hold and find entities.
        /// </summary>
        string ID { get; set; }
        string Name { get; set; }
        /// <summary>
        /// Parent links an entity to the one that holds it; it is null at the root.
        /// </summary>
        IEntityObject Parent { get; set; }
    }
}
