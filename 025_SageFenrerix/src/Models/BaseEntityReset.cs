/*
 * Adds a Reset hook that does nothing here; the record models override it to clear their
 * serialization flags.
 */
namespace Sage.Fenrerix.Models
{
    public class BaseEntityReset : BaseEntity
    {
        public virtual void Reset() { }
    }
}
