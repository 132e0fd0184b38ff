/*
 * Holds a read-write, untyped UI reference.
 */
using System;

namespace PLLIB
{
	public interface ISignalUI
	{
		Object UI{get;set;}
	}
}
