/*
 * EditFields hands out a Visual Basic Collection, and Update accepts a Collection back.
 */
using Microsoft.VisualBasic;

namespace PLLIB
{
	public interface IEditable
	{
		Collection EditFields{get;}

		void Update(Collection Fields);
	}
}
