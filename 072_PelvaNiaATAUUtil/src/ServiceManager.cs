/*
 * Controls one Windows service found by its fixed name. Every member lists the installed services,
 * takes the first with that exact, case-sensitive name and works on it; none keeps a controller
 * between calls. State changes wait up to 60000 ms (60 seconds) for the target state. Exceptions,
 * including a wait that runs out, are logged as warnings and turned into the return value.
 */
using System;
using System.Linq;
using System.ServiceProcess;

using NLog;

namespace PelvaNia.AT_AU.Util
{
    public class ServiceManager
    {
        public const string SERVICENAME = "PelvaNia.AT_AU.Service";
        /// <summary>Custom control codes the service answers (128 to 255).</summary>
        public enum ICommands { Console = 128, Restart = 129 }
        private static readonly Logger logger = LogManager.GetCurrentClassLogger();
        public ServiceManager()
        {
        }

        /// <summary>
        /// False when the service is missing or its state cannot be read.
        /// </summary>
        public static bool IsRunning
        {
            get
            {
                bool _isRunning = false;
                try
                {
                    // FirstOrDefault gives null when no service has the name, which each member
                    // treats as its not-installed case.
                    ServiceController _ServiceController = ServiceController.GetServices()
                        .Where(s => s.ServiceName == ServiceManager.SERVICENAME).FirstOrDefault();
                    if (_ServiceController != null)
                        _isRunning = (_ServiceController.Status == ServiceControllerStatus.Running);
                }
                catch (Exception ex)
                {
                    logger.Warn("Service IsRunning: {0}", ex.Message);
                }
                return _isRunning;
            }
        }
        /// <summary>
        /// This is not the opposite of IsRunning. A missing service reads as stopped here and not
        /// running there, and a paused or pending service is neither.
        /// </summary>
        public static bool IsStopped
        {
            get
            {
                bool _isStopped = true;
                try
                {
                    ServiceController _ServiceController = ServiceController.GetServices()
                        .Where(s => s.ServiceName == ServiceManager.SERVICENAME).FirstOrDefault();
                    if (_ServiceController != null)
                        _isStopped = (_ServiceController.Status == ServiceControllerStatus.Stopped);
                }
                catch (Exception ex)
                {
                    logger.Warn("Service IsStopped: {0}", ex.Message);
                }
                return _isStopped;
            }
        }

        public static bool Start()
        {
            bool success = false;
            try
            {
                ServiceController _ServiceController = ServiceController.GetServices().Where(s => s.ServiceName == ServiceManager.SERVICENAME).FirstOrDefault();
                if (_ServiceController != null)
                {
                    TimeSpan _ServiceTimeout= TimeSpan.FromMilliseconds(60000);
                    // Only a Stopped service is started. A Running one returns true at once. A
                    // paused or pending one is neither started nor waited for, and the result is
                    // just whether Status reads Running.
                    if (_ServiceController.Status == ServiceControllerStatus.Stopped)
                    {
                        _ServiceController.Start();
                        _ServiceController.WaitForStatus(ServiceControllerStatus.Running, _ServiceTimeout);
                    }

                    success = (_ServiceController.Status == ServiceControllerStatus.Running);
                }
            }
            catch (Exception ex)
            {
                logger.Warn("Service Start: {0}", ex.Message);
            }
            return success;
        }

        public static bool Stop()
        {
            // Starts as true, so a service that is not installed counts as stopped. An exception
            // after the lookup returns false.
            bool success = true;
            try
            {
                ServiceController _ServiceController = ServiceController.GetServices().Where(s => s.ServiceName == SERVICENAME).FirstOrDefault();
                if (_ServiceController != null)
                {
                    success = false;
                    TimeSpan _ServiceTimeout = TimeSpan.FromMilliseconds(60000);
                    // Only a Running service is stopped. For any other state the result is whether
                    // Status already reads Stopped, so a Paused service gives false.
                    if (_ServiceController.Status == ServiceControllerStatus.Running)
                    {
                        _ServiceController.Stop();
                        _ServiceController.WaitForStatus(ServiceControllerStatus.Stopped, _ServiceTimeout);
                    }
                    success = (_ServiceController.Status == ServiceControllerStatus.Stopped);
                }
            }
            catch (Exception ex)
            {
                logger.Warn("Service Stop: {0}", ex.Message);
            }
            return success;
        }

        /// <summary>
        /// The command is sent only while the service is Running. A missing or non-running service
        /// and any error all return silently, so callers cannot tell whether it was sent.
        /// </summary>
        public static void ExecuteCommand(int command)
        {
            try
            {
                ServiceController _ServiceController = ServiceController.GetServices().Where(s => s.ServiceName == ServiceManager.SERVICENAME).FirstOrDefault();
                if (_ServiceController != null)
                {
                    TimeSpan.FromMilliseconds(60000);
                    if (_ServiceController.Status == ServiceControllerStatus.Running)
                    {
                        _ServiceController.ExecuteCommand(command);
                    }
                }
            }
            catch (Exception ex)
            {
                logger.Warn("Service v: {0}", ex.Message);
            }
        }

        public static bool Reset()
        {
            bool success = false;
            try
            {
                ServiceController _ServiceController = ServiceController.GetServices().Where(s => s.ServiceName == ServiceManager.SERVICENAME).FirstOrDefault();
                if (_ServiceController != null)
                {
                    TimeSpan _ServiceTimeout = TimeSpan.FromMilliseconds(60000);
                    // A Running service is paused and continued rather than stopped, so the
                    // service must accept pause and continue; otherwise Pause throws and Reset
                    // returns false. A Stopped service is started instead.
                    if (_ServiceController.Status == ServiceControllerStatus.Running)
                    {
                        _ServiceController.Pause();
                        _ServiceController.WaitForStatus(ServiceControllerStatus.Paused, _ServiceTimeout);

                        _ServiceController.Continue();
                        _ServiceController.WaitForStatus(ServiceControllerStatus.Running, _ServiceTimeout);
                    }
                    else if (_ServiceController.Status == ServiceControllerStatus.Stopped)
                    {
                        _ServiceController.Start();
                        _ServiceController.WaitForStatus(ServiceControllerStatus.Running, _ServiceTimeout);
                    }
                    // States other than Running and Stopped, such as Paused, are left alone and
                    // give false.
                    success = (_ServiceController.Status == ServiceControllerStatus.Running);
                }
            }
            catch (Exception ex)
            {
                logger.Warn("Service Reset: {0}", ex.Message);
            }
            return success;
        }
    }
}
