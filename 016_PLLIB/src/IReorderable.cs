/*
 * Three moves: MoveMeDown, MoveMeUp, and MoveMeTo with a target SequenceID.
 */
namespace PLLIB
{
	public interface IReorderable
	{
		void MoveMeDown();
		
		void MoveMeTo(int SequenceID);
		
		void MoveMeUp();
	}
}
