/*
 * Bundles what a copy needs: the object being copied, fields to ignore, where the copy goes, and
 * how its children are handled.
 */
using System;

namespace PLLIB
{
	public class CCopyInstructions
	{
        public IBrowsable ObjectClone;
        public Object IgnoreFields;
        public eCopyToOption CopyToOption;
        public eCopyChildOptions CopyChildOption;
        public String ParentContainerIDName;
    }
}
