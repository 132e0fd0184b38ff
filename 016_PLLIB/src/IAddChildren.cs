/*
 * Declares one member, UserAdd, which returns its result as an untyped Object.
 */
using System;

namespace PLLIB
{
	public interface IAddChildren
	{
		
		Object UserAdd();
	}
}
