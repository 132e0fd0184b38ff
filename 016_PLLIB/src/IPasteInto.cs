/*
 * Both members take CCopyInstructions by ref, so an implementer may replace the caller's
 * reference; CanPasteThis returns a bool and Paste returns an Object.
 */
using System;

namespace PLLIB
{
	public interface IPasteInto
	{
		bool CanPasteThis(ref CCopyInstructions CopyInstructs);
		
		Object Paste(ref CCopyInstructions CopyInstructs);
	}
}
