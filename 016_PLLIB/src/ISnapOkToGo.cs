/*
 * Declares a single parameterless Check that returns no value.
 */
namespace PLLIB
{
    public interface ISnapOkToGo
    {
		void Check();
	}
}
