/*
 * Lazily created process-wide holder of transaction IDs. Fee and prenote DataIn refill these
 * lists, and the status-update DataOut writes them out and empties them.
 */
using System.Collections.Generic;

namespace COMLib.DataTypes
{
	class ProcessorState
	{
		private static ProcessorState s_instance;

		protected ProcessorState()
		{
			LastFeesReceived = new List<string>();
			LastPrenotesReceived = new List<string>();
		}

		public static ProcessorState Instance
		{
			get { return s_instance ?? (s_instance = new ProcessorState()); }
		}

		public List<string> LastPrenotesReceived { get; private set; }
		public List<string> LastFeesReceived { get; private set; }
	}
}
