/*
 * Declares a single parameterless Parse that returns a String.
 */
using System;

namespace PLLIB
{
	public interface IParseable
	{
		String Parse();
	}
}
