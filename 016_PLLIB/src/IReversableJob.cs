/*
 * Declares BeginTrans, Run and RollBackTrans, all parameterless and void.
 */
namespace PLLIB
{
	public interface IReversableJob
	{
		void BeginTrans();
		
		void RollBackTrans();
		
		void Run();
	}
}
