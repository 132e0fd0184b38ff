/*
 * AppObject is write-only, so callers can set it but cannot read it back through this interface.
 */
using System;

namespace PLLIB
{
    public interface ISnapCheckUIDetails
    {
		Object AppObject{set;}
	}
}
