/*
 * Wraps one connected explorer COM object. The constructor subscribes a BieEvents sink to the
 * object's event connection point, and Release undoes that subscription and frees the COM
 * references once. Quit events release the session and ask the manager for cleanup. Launch-task
 * events are packed into a new shared-memory block, and the block's atom id is posted through the
 * manager.
 */
namespace Sage.Erp100.Launcher.Bie {
	using System;
	using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Text;

	public class BieSession {
        private readonly IConnectionPointContainer _connectionPointContainer;
		private readonly IConnectionPoint _connectionPoint;
		private readonly BieManager _manager;
		private readonly int _cookie;

        private ObtaNor.Explorer _session;
        private BieEvents _events;

        /// <summary>
        /// Flattens launch data into newline-separated key=value lines. Null gives an empty string,
        /// a plain object gives its text plus '=', and an object[] gives each item followed by '='
        /// with no value. For object[,], each row uses columns 0 and 1, so {{"A",1},{"B",2}}
        /// becomes "A=1\nB=2". Any other type falls back to ToString.
        /// </summary>
        internal static string ObjectToList(object data)
        {
            var sb = new StringBuilder();

            if (data == null)
            {
                return sb.ToString();
            }

            Type baseType = typeof(object);
            if (data.GetType() == baseType)
            {
                sb.Append(data);
                sb.Append('=');
                return sb.ToString();
            }

            if (data.GetType() == baseType.MakeArrayType())
            {
                var values = (object[])data;
                for (int i = 0; i < values.Length; i++)
                {
                    if (i > 0)
                    {
                        sb.Append('\n');
                    }
                    sb.Append($"{values[i]}=");
                }

                return sb.ToString();
            }

            if (data.GetType() == baseType.MakeArrayType(2))
            {
                var values = (object[,])data;
                for (int x = 0; x <= values.GetUpperBound(0); x++)
                {
                    if (x > 0)
                    {
                        sb.Append('\n');
                    }

                    sb.Append($"{values[x, 0]}={values[x, 1]}");
                }

                return sb.ToString();
            }

            return data.ToString();
        }

        internal void SessionOnLaunchTask(int id, string user, string password, string company, object dataValues, ref int cursorDelay)
        {
            // Stays -1 if anything below fails. DoLaunchTask ignores negative ids, so no launch
            // message is posted in that case.
            int taskId = -1;

            int hwnd = ((IntPtr)_manager.WindowHandle).ToInt32();
            string queryData = $"{id};{user};{password};{company};{ObjectToList(dataValues)}";
            // Set before any other work, so the caller gets it through the ref argument even when
            // the block cannot be built.
            cursorDelay = 500;

            try
            {
                // The block holds 4 handle bytes, then the text, plus 2 spare bytes. Example: a
                // 30-character record gives a 36-byte block and a 35-byte buffer (4 handle bytes,
                // 30 text bytes, one zero terminator), which fits. The block is registered before
                // anything is written, so the manager still disposes it if Write throws.
                var shm = new BieSharedMemory(Guid.NewGuid().ToString("D"), 4 + queryData.Length + 2);
                _manager.AddSharedTask(shm);

                // ASCII gives one byte per character, so the byte count matches the
                // queryData.Length used for sizing.
                var actualData = Encoding.ASCII.GetBytes(queryData);
                var tmpData = new byte[4 + actualData.Length + 1];
                // The handle's four bytes go first, in machine byte order.
                var hwndData = BitConverter.GetBytes(hwnd);
                for (int i = 0; i < hwndData.Length; i++)
                {
                    tmpData[i] = hwndData[i];
                }

                for (int i = 0; i < actualData.Length; i ++)
                {
                    tmpData[i + 4] = actualData[i];
                }

                shm.Write(tmpData, tmpData.Length);
                // The block's global atom serves as the task id posted to the launcher.
                taskId = shm.Id;
            }
            catch (Exception ex)
            {
                _manager.Logger.Error($"Failed to create task for launch.", ex);
            }
            finally
            {
                _manager.DoLaunchTask(taskId);
            }
        }

        /// <summary>
        /// The cleanup notice is posted even if Release throws, so the manager can still drop this
        /// session later.
        /// </summary>
        internal void SessionOnQuit()
		{
            try
            {
                Release();
            }
			finally
			{
				_manager.DoNotifyCleanup();
            }
		}

        public BieSession(BieManager manager, ObtaNor.Explorer session)
		{
			_manager = manager ?? throw new ArgumentNullException("manager");
            _session = session ?? throw new ArgumentNullException("session");
            _events = new BieEvents(this);
			
			Guid g = typeof(ObtaNor.IExplorerEvents).GUID;

            // The explorer is cast to its connection point container to find the IExplorerEvents
            // source. The cookie returned by Advise is kept because Unadvise needs it.
            _connectionPointContainer = (IConnectionPointContainer)_session;
			_connectionPointContainer.FindConnectionPoint(ref g, out _connectionPoint);
			_connectionPoint.Advise(_events, out _cookie);
		}
		
		public void Release()
		{
            if (Disconnected) //Prevent double release
            {
                return;
            }

			try
			{
				if (_connectionPoint != null)
				{
                    _connectionPoint.Unadvise(_cookie);
                }

                // FinalReleaseComObject drops every runtime reference count, so these objects
                // cannot be used afterward.
                Marshal.FinalReleaseComObject(_connectionPoint);
                Marshal.FinalReleaseComObject(_connectionPointContainer);

                Marshal.FinalReleaseComObject(_session);
            }
			catch (Exception ex)
			{
				_manager.Logger.Error($"Failed to release BIE events.", ex);
			}
			finally
			{
				// Set even when releasing failed, so Cleanup drops this session and later calls
				// return early.
				Disconnected = true;

				_events = null;
                _session = null;
			}
		}

		public bool Disconnected { get; private set; }
	}
}
