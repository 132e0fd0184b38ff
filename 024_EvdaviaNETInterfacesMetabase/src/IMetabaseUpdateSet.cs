/*
 * COM-visible contract whose All method returns updates as a MetabaseUpdateCollection keyed by
 * version.
 */
using System.Runtime.InteropServices;

namespace Evdavia.NET.Interfaces.Metabase
{
    [ComVisible(true)]
    public interface IMetabaseUpdateSet 
    {
        MetabaseUpdateCollection All();
    }
}
