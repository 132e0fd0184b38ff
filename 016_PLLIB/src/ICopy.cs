/*
 * Exposes a read-only CCopyInstructions, the same type that IPasteInto methods receive.
 */
namespace PLLIB
{
	public interface ICopy
	{
		CCopyInstructions CopyInstructs{get;}
	}
}
