/*
 * Sink for the separator's event interface: it stores the owning control but defines no event
 * methods, so it raises nothing on the owner.
 */
using System.Runtime.InteropServices;

using XtremeCommandBars;

namespace AxXtremeCommandBars
{
    // Event binder for connection point interface _DBackstageSeparatorEvents

    [ClassInterface(ClassInterfaceType.None)]
	public class AxBackstageSeparatorEventMulticaster : XtremeCommandBars._DBackstageSeparatorEvents
	{
		private AxBackstageSeparator parent;

		public AxBackstageSeparatorEventMulticaster(AxBackstageSeparator parent)
		{
			this.parent = parent;
		}
		
	}


}
