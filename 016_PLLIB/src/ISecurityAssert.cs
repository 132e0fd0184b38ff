/*
 * Stores FCE and OCE matrices as untyped Objects, each with an optimistic permit flag, plus a
 * control object type given by both name and ID. Each check comes in a bool form and an Assert
 * form. Only the OCE checks take an object ID, and AssertPermittedOCE also takes an optional Name.
 */
using System;

namespace PLLIB
{
	public interface ISecurityAssert
	{
		String ControlObjectType{get;set;}

		int ControlObjectTypeID{get;set;}

		Object FCEMatrix{get;set;}

		Object OCEMatrix{get;set;}

		bool OptimisticFuncPermit{get;set;}

		bool OptimisticObjPermit{get;set;}

		void AssertPermittedFCE(Object ActionID);

		void AssertPermittedOCE(int ID, Object ActionID, String Name = "");
		
		bool PermittedFCE(Object ActionID);
		
		bool PermittedOCE(int ID, Object ActionID);
	}
}
