using System;
using stdole;

namespace PLLIB
{
	public interface ICustomMethods
	{
		Object MethodCallList{get;}
		
		Object MethodDescList{get;}
		
		/// <summary>
		/// The indexer is exposed as Item, keyed by a string key.
		/// </summary>
		StdPicture this[String Key]{get;}
		
		bool UsesToolbar{get;}
		
		/// <summary>
		/// Name is untyped, so it can be any entry taken from MethodCallList.
		/// </summary>
		void ExecMethod(Object Name);
	}
}
