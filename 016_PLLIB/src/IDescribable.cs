/*
 * Three read-only values, Description, Help and Explain, each returned as an untyped Object.
 */
using System;

namespace PLLIB
{
	public interface IDescribable
	{
		Object Description{get;}
		
		Object Help{get;}
		
		Object Explain{get;}
	}
}
