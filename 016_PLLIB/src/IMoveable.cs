/*
 * Read-only flags and names, including the parent key field and the entity name, plus two calls:
 * ActionMove takes the original and new place IDs, and Move takes none.
 */
using System;

namespace PLLIB
{
	public interface IMoveable
	{
		bool MoveableDisabled{get;}
		
		String ParentKeyField{get;}
		
		String SVDEntityName{get;}
		
		bool UseGenericMoveAction{get;}

		Object ActionMove(int OriginalPlaceID, int NewPlaceID);

		Object Move();
	}
}
