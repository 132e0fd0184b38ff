/*
 * Wraps one TaskService and hands out TaskWrapper objects for tasks in its root folder. It also
 * provides static helpers that query and start the Windows service whose service name is held in
 * ServiceName. The instance creates the TaskService in its constructor and releases it in Dispose.
 * Every TaskWrapper it returns receives that same TaskService, so wrappers keep a reference to a
 * service that Dispose has released.
 */
using System;
using Microsoft.Win32.TaskScheduler;
using System.ServiceProcess;
using System.Linq;

namespace Sage.TaskSchedule
{
    public class Scheduler : IDisposable
    {
        #region Internal Constants
        const string ServiceName = "Schedule";
        #endregion Internal Constants

        #region Public Constructors
        public Scheduler()
        {
            _service = new TaskService();
            // The computer name is stored in UNC form, e.g. \\PC01 for machine PC01. It is only
            // reported by TargetComputer; the TaskService is not given this value here.
            _computer = "\\\\" + Environment.MachineName;
        }
        #endregion Public Constructors

        #region Public Properties
        public string TargetComputer
        {
            get { return _computer; }
            set
            {
                // This redirects the shared TaskService, so TaskWrapper objects created afterwards
                // by GetTask or NewTask work against the new server.
                _service.TargetServer = value;
                _computer = value;
            }
        }
        #endregion Public Properties

        #region Public Methods
        /// <summary>
        /// Returns the ServiceControllerStatus as a number, or 0 when no installed service has
        /// exactly this (case-sensitive) name. The enum starts at Stopped = 1, so 0 never matches a
        /// real status.
        /// </summary>
        public static long GetServiceState()
        {
            using (var service = ServiceController.GetServices()
                .Where(s => s.ServiceName.Equals(ServiceName))
                .FirstOrDefault())
            {
                return service == null ? 0 : (int)service.Status;
            }
        }

        public static bool IsServiceStarted()
        {
            return GetServiceState() == (long)ServiceControllerStatus.Running;
        }

        /// <summary>
        /// When no service matches, service is null and the Start call throws a
        /// NullReferenceException. Start only asks the service to start and does not wait for it to
        /// reach Running.
        /// </summary>
        public static void StartService()
        {
            using (var service = ServiceController.GetServices()
                .Where(s => s.ServiceName.Equals(ServiceName))
                .FirstOrDefault())
            {
                service.Start();
            }
        }

        public TaskWrapper GetTask(string taskName)
        {
            if (string.IsNullOrWhiteSpace(taskName))
                throw new ArgumentNullException(nameof(taskName));

            // Only the root folder is searched, and names compare case-insensitively. A missing
            // task is reported as FileNotFoundException instead of null.
            Task task = _service.RootFolder.GetTasks()
                .Where(t => t.Name.Equals(taskName, StringComparison.OrdinalIgnoreCase))
                .FirstOrDefault();

            if (task == null)
                throw new System.IO.FileNotFoundException();

            return new TaskWrapper(_service, task);
        }

        public TaskWrapper NewTask(string taskName)
        {
            return new TaskWrapper(_service, taskName);
        }

        public void DeleteTask(string taskName)
        {
            // Passing false means a name with no matching task is ignored instead of raising an
            // exception.
            _service.RootFolder.DeleteTask(taskName, false);
        }
        #endregion Public Methods

        #region IDisposable Members
        bool _disposed;

        /// <summary>
        /// The TaskService is released only on an explicit Dispose call. The object is marked
        /// disposed even if TaskService.Dispose throws, so a second call does nothing.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (_disposed || !disposing)
                return;

            try
            {
                if (_service == null)
                    return;

                try
                {
                    _service.Dispose();
                }
                finally
                {
                    _service = null;
                }
            }
            finally
            {
                _disposed = true;
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
        #endregion IDisposable Members

        #region Private Data Members
        TaskService _service;
        string _computer;
        #endregion Private Data Members
    }
}
