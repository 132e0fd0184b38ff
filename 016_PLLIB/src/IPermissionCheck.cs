/*
 * Both members take an Action and an OverrideID that defaults to -1; PermissionCheck returns a
 * bool and AssertPermissionCheck returns nothing.
 */
using System;

namespace PLLIB
{
	public interface IPermissionCheck
	{
		void AssertPermissionCheck(Object Action, int OverrideID = -1);
		
		bool PermissionCheck(Object Action, int OverrideID = -1);
	}
}
