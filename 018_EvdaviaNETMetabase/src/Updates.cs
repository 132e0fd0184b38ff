using Evdavia.NET.Interfaces.Metabase;

namespace Evdavia.NET.Metabase
{
	/// <summary>
	/// The metabase updates this library hands to the host, which applies those newer than its
	/// metabase version in the order listed. This build carries no update scripts.
	/// </summary>
	public class Updates : IMetabaseUpdateSet
	{
		public MetabaseUpdateCollection All()
		{
			return new MetabaseUpdateCollection();
		}
	}
}
