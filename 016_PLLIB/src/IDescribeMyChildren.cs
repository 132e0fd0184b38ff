/*
 * A single read-write string, Description; IDescribable's Description is instead a read-only
 * Object.
 */
using System;

namespace PLLIB
{
	public interface IDescribeMyChildren
	{
		String Description{get;set;}
	}
}
