/*
 * Declares a single Delete that takes no arguments and returns no value.
 */
namespace PLLIB
{
	public interface IDeletable
	{
		void Delete();
	}
}
