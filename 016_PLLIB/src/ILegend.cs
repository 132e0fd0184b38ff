/*
 * ItemCount gives the number of entries; each entry has text from an indexer named ItemText and an
 * icon from get_ItemIcon.
 */
using System;

namespace PLLIB
{
	public interface ILegend
	{
		int ItemCount{get;}

		[System.Runtime.CompilerServices.IndexerName("ItemText")]
		Object this[int Index]{get;}

		[System.Runtime.CompilerServices.SpecialName]
		Object get_ItemIcon(int Index);
	}
}
