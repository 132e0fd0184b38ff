namespace Sage.Data.Search.Interfaces
{
    /// <summary>
    /// Interface for reference count objects which support required references.
    /// </summary>
    public interface IRefCount
    {
        /// <summary>
        /// Add reference count to this object.
        /// </summary>
        /// <returns>New reference count for current object.</returns>
        int AddRef();

        /// <summary>
        /// Decrement reference count pointing to this object.
        /// </summary>
        /// <returns>New reference count for current object, -1 if source object disposed.</returns>
        int ReleaseRef();

        /// <summary>
        /// Gets current reference count of this object.
        /// </summary>
        int RefCount { get; }
    }
}
