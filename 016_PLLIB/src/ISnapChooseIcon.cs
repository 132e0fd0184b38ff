/*
 * Exposes a read-only string, IconIdentifier.
 */
using System;

namespace PLLIB
{
    public interface ISnapChooseIcon
    {
		String IconIdentifier{get;}
	}
}
