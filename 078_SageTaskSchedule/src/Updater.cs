/*
 * Installs and drives an updater executable through the Task Scheduler, using the Application
 * event log as the signal path. CreateTask registers a task that runs the executable from the
 * common application data folder whenever UpdateTaskEventLogSource writes an event, and it creates
 * both event sources. RunTask checks the executable's signature and writes that trigger event. It
 * then polls the log for a start entry and a success or failure entry from
 * UpdateExeEventLogSource. A nested dispatcher frame keeps the calling thread's message loop
 * running meanwhile. RunTask relies on the task registered by CreateTask.
 */
using System;
using System.Collections.Specialized;
using System.Diagnostics;
using System.Linq;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Security.Principal;
using System.IO;
using System.Text.RegularExpressions;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Threading;
using Microsoft.Win32.TaskScheduler;

namespace Sage.TaskSchedule
{
    public static class Updater
    {
        #region Internal Constants
        const string EventLogEntry = "Sage 100 Update task event trigger.";
        const string SageCommonFolder = @"Sage\Common Components";
        const string TaskAuthor = "Sage Software";
        const string TaskDescription = "Sage 100 Workstation Update task";
        const string TaskExecutable = "Lorvovia.WksUpdate.exe";
        const string TaskSource = "Sage 100 Installer";
        const string UpdateTaskName = "Sage 100 Workstation Update";
        const string UpdateEventLogName = "Application";
        const string UpdateTaskEventLogSource = "LorvoviaUpdateTask";
        const string UpdateExeEventLogSource = "LorvoviaUpdateExecution";
        const string Seperator = "\" \"";
        const string Quote = "\"";
        /// <summary>
        /// Instance ids RunTask looks for from UpdateExeEventLogSource: TriggerEventId first, then
        /// SuccessEventId or FailureEventId decides the result.
        /// </summary>
        const int TriggerEventId = 9;
        const int SuccessEventId = 1;
        const int FailureEventId = 5;
        /// <summary>
        /// Values in milliseconds: the start entry is polled every second, the result every three
        /// seconds, and each wait gives up after 15 seconds without progress.
        /// </summary>
        const int InitializeDelay = 1000;
        const int RunningDelay = 3000;
        const int Timeout = 15000;
        /// <summary>
        /// Expected subject attributes of the signing certificate; VerifySignature compares each
        /// one case-insensitively.
        /// </summary>
        const string CertCommonName = "SYVAVIK";
        const string CertOrganization = "SYVAVIK";
        const string CertLocality = "SPRINGFIELD";
        const string CertState = "EXAMPLESTATE";
        const string CertCountry = "US";
        #endregion Internal Constants

        #region Private Functions
        /// <summary>
        /// Blocks the caller inside a nested dispatcher frame that keeps processing the current
        /// thread's message queue. A continuation ends the frame once the task finishes, and the
        /// same task is returned, already completed.
        /// </summary>
        static Task<TResult> WaitWithPumping<TResult>(this Task<TResult> task)
        {
            if (task == null)
                throw new ArgumentNullException(nameof(task));

            var nestedFrame = new DispatcherFrame();
            task.ContinueWith(t => nestedFrame.Continue = false);
            Dispatcher.PushFrame(nestedFrame);
            return task;
        }

        /// <summary>
        /// Builds the chain with online revocation checking, but ignores expired certificates and
        /// unknown revocation status at every level. It also requires the application policy named
        /// by the OID. The method returns true only if the chain builds under these rules.
        /// </summary>
        static bool IsCodeSigningChainValid(X509Certificate2 certificate)
        {
            using (X509Chain chain = new X509Chain())
            {
                chain.ChainPolicy.RevocationMode = X509RevocationMode.Online;
                chain.ChainPolicy.VerificationFlags =
                    X509VerificationFlags.IgnoreNotTimeValid |
                    X509VerificationFlags.IgnoreEndRevocationUnknown |
                    X509VerificationFlags.IgnoreCertificateAuthorityRevocationUnknown |
                    X509VerificationFlags.IgnoreCtlSignerRevocationUnknown |
                    X509VerificationFlags.IgnoreRootRevocationUnknown;
                chain.ChainPolicy.ApplicationPolicy.Add(new Oid("1.3.6.1.5.5.7.3.3"));
                return chain.Build(certificate);
            }
        }

        /// <summary>
        /// A missing file throws. Every other failure is turned into false by the catch: no
        /// signature, a failed chain, a malformed subject or a missing attribute.
        /// </summary>
        static bool VerifySignature(string fileName)
        {
            if (!File.Exists(fileName))
                throw new FileNotFoundException();

            try
            {
                using (X509Certificate certificate = X509Certificate.CreateFromSignedFile(fileName))
                using (X509Certificate2 signingCertificate = new X509Certificate2(certificate))
                {
                    if (!IsCodeSigningChainValid(signingCertificate))
                        return false;

                    // Whitespace is removed from the whole subject before splitting. The regex
                    // splits only on commas followed by an even number of quotes, so commas inside
                    // quoted values stay part of the value.
                    string unescapedSubject = Regex.Replace(certificate.Subject, @"\s+", string.Empty);
                    Regex notInQuotes = new Regex(",(?=(?:[^\"]*\"[^\"]*\")*(?![^\"]*\"))");
                    string[] attributes = notInQuotes.Split(unescapedSubject);
                    NameValueCollection values = new NameValueCollection(attributes.Length);
                    foreach (string attribute in attributes)
                    {
                        // Quotes are stripped from the key, and all punctuation and symbols from
                        // the value, so a quoted "A.B,C" becomes ABC. An attribute without '='
                        // throws on keyValuePair[1], and text after a second '=' is dropped.
                        string[] keyValuePair = attribute.Split(new[] { '=' });
                        values.Add(
                            Regex.Replace(keyValuePair[0], "\"", string.Empty),
                            Regex.Replace(keyValuePair[1], @"[\p{P}\p{S}]", string.Empty)
                        );
                    }
                    // A key that occurs twice comes back from Get as both values joined by a
                    // comma, which never equals a single expected value. A missing key gives null,
                    // so its Equals call throws and the catch returns false.
                    string commonName = values.Get("CN");
                    string organization = values.Get("O");
                    string locality = values.Get("L");
                    string state = values.Get("S");
                    string country = values.Get("C");

                    return commonName.Equals(CertCommonName, StringComparison.OrdinalIgnoreCase)
                        && organization.Equals(CertOrganization, StringComparison.OrdinalIgnoreCase)
                        && locality.Equals(CertLocality, StringComparison.OrdinalIgnoreCase)
                        && state.Equals(CertState, StringComparison.OrdinalIgnoreCase)
                        && country.Equals(CertCountry, StringComparison.OrdinalIgnoreCase);
                }
            }
            catch (Exception)
            {
                return false;
            }
        }
        #endregion Private Functions

        #region Public Functions

        /// <summary>
        /// Quotes are stripped from each argument, then every argument is wrapped in quotes and
        /// joined with spaces, e.g. a and b"c give "a" "bc". No arguments gives null, so the action
        /// has no arguments. A null element throws in Replace.
        /// </summary>
        public static void CreateTask(params string[] updateArgs)
        {
            if (updateArgs == null)
                throw new ArgumentNullException(nameof(updateArgs));

            string args = updateArgs.Length > 0 ?
                Quote + string.Join(Seperator, updateArgs.Select(s => s.Replace("\"", string.Empty)).ToList()) + Quote :
                null;

            string targetDirectory = Path.Combine(
                Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                SageCommonFolder
            );

            // The task is registered for the calling user with the highest run level and S4U
            // logon. No password is stored, and the task can run without that user's interactive
            // session.
            string identityName = WindowsIdentity.GetCurrent().Name;

            if (!Scheduler.IsServiceStarted())
                Scheduler.StartService();

            using (TaskService ts = new TaskService())
            {
                using (TaskDefinition td = ts.NewTask())
                {
                    td.RegistrationInfo.Description = TaskDescription;
                    td.RegistrationInfo.Author = TaskAuthor;
                    td.RegistrationInfo.Source = TaskSource;
                    td.Principal.UserId = identityName;
                    td.Principal.RunLevel = TaskRunLevel.Highest;
                    td.Settings.Compatibility = TaskCompatibility.V2_2;
                    td.Settings.Enabled = true;
                    td.Settings.Hidden = false;
                    // IgnoreNew means a trigger event that arrives while the executable is still
                    // running does not start a second instance.
                    td.Settings.MultipleInstances = TaskInstancesPolicy.IgnoreNew;
                    td.Settings.Priority = ProcessPriorityClass.High;
                    td.Actions.Add(new ExecAction(
                        Path.Combine(targetDirectory, TaskExecutable),
                        args,
                        targetDirectory)
                    );
                    // Fires on any entry that UpdateTaskEventLogSource writes to the Application
                    // log; the null argument leaves out an event id filter.
                    td.Triggers.Add(new EventTrigger(UpdateEventLogName, UpdateTaskEventLogSource, null));

                    ts.RootFolder.RegisterTaskDefinition(
                        UpdateTaskName,
                        td,
                        TaskCreation.CreateOrUpdate,
                        identityName,
                        null,
                        TaskLogonType.S4U,
                        null
                    );
                }
            }

            // Both sources are created after registration: the trigger source that RunTask writes
            // with, and the source whose entries it polls.
            if (!EventLog.SourceExists(UpdateTaskEventLogSource))
                EventLog.CreateEventSource(UpdateTaskEventLogSource, UpdateEventLogName);

            if (!EventLog.SourceExists(UpdateExeEventLogSource))
                EventLog.CreateEventSource(UpdateExeEventLogSource, UpdateEventLogName);
        }

        public static bool RunTask()
        {
            string targetFile = Path.Combine(
                Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                SageCommonFolder,
                TaskExecutable
            );

            // A file whose signature does not verify stops the run before any event is written, so
            // the task is never triggered.
            if (!VerifySignature(targetFile))
                return false;

            Task<bool> task = System.Threading.Tasks.Task.Run(() =>
            {
                // The start time is truncated to whole seconds so that an entry written in the
                // same second still passes the TimeWritten >= beforeTrigger test. For example,
                // 10:15:42.700 becomes 10:15:42.
                DateTime beforeTrigger = DateTime.Now;
                beforeTrigger = beforeTrigger.AddTicks(-(beforeTrigger.Ticks % TimeSpan.TicksPerSecond));
                // Writing this entry through UpdateTaskEventLogSource is what fires the event
                // trigger registered by CreateTask.
                using (EventLog eventLog = new EventLog(UpdateEventLogName) { Source = UpdateTaskEventLogSource })
                    eventLog.WriteEntry(EventLogEntry);

                using (EventLog eventLog = new EventLog(UpdateEventLogName))
                {
                    bool found = false;
                    bool running = false;

                    int timerStart = Environment.TickCount;
                    // The timeout is checked before sleeping, so a start entry found on the final
                    // poll still counts. Without one after 15 seconds, the task returns false.
                    while (!found)
                    {
                        found = eventLog.Entries.Cast<EventLogEntry>()
                            .Where(x => x.TimeWritten >= beforeTrigger &&
                                x.Source == UpdateExeEventLogSource &&
                                x.InstanceId == TriggerEventId)
                            .Select(x => new { x.TimeWritten, x.Message, x.InstanceId })
                            .FirstOrDefault() != null;

                        if ((Environment.TickCount - timerStart) >= Timeout)
                            break;

                        if (!found)
                            Thread.Sleep(InitializeDelay);
                    }

                    if (!found)
                        return false;

                    // The timer restarts for the result phase. Because polls are three seconds
                    // apart, the actual wait after the executable disappears can reach about 18
                    // seconds.
                    timerStart = Environment.TickCount;
                    while (running == false)
                    {
                        // The first success or failure entry written since the truncated start
                        // time decides the outcome.
                        var result = eventLog.Entries.Cast<EventLogEntry>()
                            .Where(x => x.TimeWritten >= beforeTrigger &&
                                x.Source == UpdateExeEventLogSource &&
                                (x.InstanceId == SuccessEventId ||
                                    x.InstanceId == FailureEventId))
                            .Select(x => new
                            {
                                x.TimeWritten,
                                x.Message,
                                x.InstanceId
                            })
                            .FirstOrDefault();
                        if (result != null)
                        {
                            running = true;
                            return result.InstanceId == SuccessEventId;
                        }
                        else
                        {
                            // Gives up once the updater has been gone for the timeout without a result.
                            if (Process.GetProcessesByName(Path.GetFileNameWithoutExtension(TaskExecutable)).Length > 0)
                                timerStart = Environment.TickCount;
                            else if ((Environment.TickCount - timerStart) >= Timeout)
                                break;
                            Thread.Sleep(RunningDelay);
                        }
                    }
                    return false;
                }
            });

            // This blocks with message pumping until the background work ends. The result is true
            // only if that work completed without an exception and found a success entry.
            task.WaitWithPumping();
            return task.IsCompleted &&
                !task.IsFaulted &&
                task.Result;
        }
        #endregion Public Functions
    }
}
