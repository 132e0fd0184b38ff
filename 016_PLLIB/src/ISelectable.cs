/*
 * A single read-write bool, Selected.
 */
namespace PLLIB
{
	public interface ISelectable
	{
		bool Selected{get;set;}
	}
}
