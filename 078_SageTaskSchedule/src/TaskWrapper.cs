/*
 * Represents one scheduled task, either an already registered Task or a new definition to be
 * registered under a given name. It exposes the task's action, comment, account and a small set of
 * flags. Edits go to the held TaskDefinition, except that ApplicationName, Parameters and
 * WorkingDirectory are kept separately and only written into the definition by Save. Save
 * registers the definition, swaps in the registered Task and reloads the definition from it, so
 * SetAccountInformation has to come before Save for its credentials to be used. Triggers are
 * edited through TriggerWrapper objects bound to the definition's trigger collection.
 */
using System;
using System.Globalization;
using System.Linq;
using Microsoft.Win32.TaskScheduler;

namespace Sage.TaskSchedule
{
    public class TaskWrapper : IDisposable
    {
        #region Internal Constants

        /// <summary>
        /// Bit values of the Flags word. GetFlags and SetFlags translate only TASK_FLAG_HIDDEN and
        /// TASK_FLAG_DISABLED, so other bits passed to Flags have no effect on the task.
        /// </summary>
        const long TASK_FLAG_INTERACTIVE = 0x00000001L;
        const long TASK_FLAG_DELETE_WHEN_DONE = 0x00000002L;
        const long TASK_FLAG_DISABLED = 0x00000004L;
        const long TASK_FLAG_START_ONLY_IF_IDLE = 0x00000010L;
        const long TASK_FLAG_KILL_ON_IDLE_END = 0x00000020L;
        const long TASK_FLAG_DONT_START_IF_ON_BATTERIES = 0x00000040L;
        const long TASK_FLAG_KILL_IF_GOING_ON_BATTERIES = 0x00000080L;
        const long TASK_FLAG_RUN_ONLY_IF_DOCKED = 0x00000100L;
        const long TASK_FLAG_HIDDEN = 0x00000200L;
        const long TASK_FLAG_RUN_IF_CONNECTED_TO_INTERNET = 0x00000400L;
        const long TASK_FLAG_RESTART_ON_IDLE_RESUME = 0x00000800L;
        const long TASK_FLAG_SYSTEM_REQUIRED = 0x00001000L;
        const long TASK_FLAG_RUN_ONLY_IF_LOGGED_ON = 0x00002000L;
        #endregion Internal Constants

        #region Public Constructors
        /// <summary>
        /// A wrapper for a new task: _task stays null until Save registers the definition, so
        /// EditTask does nothing and Run saves first.
        /// </summary>
        public TaskWrapper(TaskService service, string taskName)
        {
            if (string.IsNullOrWhiteSpace(taskName))
                throw new ArgumentNullException(nameof(taskName));

            _service = service ?? throw new ArgumentNullException(nameof(service));
            _definition = _service.NewTask();
            _taskName = taskName;
        }

        public TaskWrapper(TaskService service, Task task)
        {
            _service = service ?? throw new ArgumentNullException(nameof(service));
            _task = task ?? throw new ArgumentNullException(nameof(task));
            _definition = task.Definition;
            _taskName = task.Name;

            // Only the first action is read, and only when it is an ExecAction. Otherwise the
            // three action properties stay null.
            ExecAction execAction = _definition.Actions
                .FirstOrDefault() as ExecAction;
            if (execAction != null)
            {
                ApplicationName = execAction.Path;
                Parameters = execAction.Arguments;
                WorkingDirectory = execAction.WorkingDirectory;
            }
        }
        #endregion Public Constructors

        #region Public Properties

        /// <summary>
        /// Read from the principal; it changes only after Save reloads the definition, not when
        /// SetAccountInformation is called.
        /// </summary>
        public string AccountName
        {
            get { return _definition.Principal.Account; }
        }

        public string ApplicationName { get; set; }

        public string Comment
        {
            get { return _definition.RegistrationInfo.Description; }
            set { _definition.RegistrationInfo.Description = value; }
        }

        public long Flags
        {
            get { return GetFlags(); }
            set { SetFlags(value); }
        }

        public string Parameters { get; set; }

        public string WorkingDirectory { get; set; }
        #endregion Public Properties

        #region Private Methods

        void DisposeTask()
        {
            if (_task == null)
                return;

            try
            {
                _task.Dispose();
            }
            finally
            {
                _task = null;
            }
        }

        /// <summary>
        /// Parses the OS version's major.minor as a number with the invariant culture, so "6.3"
        /// gives 6.3 regardless of locale. Version 10 or higher maps to V2_3, above 6.1 to V2_2,
        /// exactly 6.1 to V2_1, and anything lower or unparseable to V2.
        /// </summary>
        static TaskCompatibility GetTaskCompatibility()
        {
            double version;
            bool success = double.TryParse(
                Environment.OSVersion.Version.ToString(2),
                NumberStyles.Float,
                CultureInfo.InvariantCulture,
                out version
            );

            if (!success)
                return TaskCompatibility.V2;

            if (version >= 10.0)
                return TaskCompatibility.V2_3;

            if (version > 6.1)
                return TaskCompatibility.V2_2;

            if (version == 6.1)
                return TaskCompatibility.V2_1;

            return TaskCompatibility.V2;
        }

        /// <summary>
        /// Builds a flags word from two settings, e.g. a hidden but enabled task gives 0x200.
        /// </summary>
        long GetFlags()
        {
            long flags = 0;
            if (_definition.Settings.Hidden)
                flags |= TASK_FLAG_HIDDEN;
            if (!_definition.Settings.Enabled)
                flags |= TASK_FLAG_DISABLED;
            return flags;
        }

        bool IsNewVersion()
        {
            return _service.HighestSupportedVersion >= new Version(1, 2);
        }

        /// <summary>
        /// Both settings are overwritten on every call. 0x204 hides and disables the task, while 0
        /// makes it visible and enabled.
        /// </summary>
        void SetFlags(long flags)
        {
            _definition.Settings.Hidden = ((flags & TASK_FLAG_HIDDEN) == TASK_FLAG_HIDDEN);
            _definition.Settings.Enabled = ((flags & TASK_FLAG_DISABLED) == 0);
        }

        #endregion Private Methods

        #region Public Methods

        public TriggerWrapper CreateTrigger()
        {
            // The returned wrapper holds no trigger, so its GetSettings returns defaults. Its
            // SetTrigger clears this definition's triggers and adds the new one.
            return new TriggerWrapper(_definition.Triggers);
        }

        public void EditTask()
        {
            if (_task == null)
                return;

            // RegisterTaskOnAccept lets the dialog store the task itself when accepted. This
            // wrapper's _definition is not reloaded afterwards.
            TaskEditDialog dialog = new TaskEditDialog()
            {
                Editable = true,
                RegisterTaskOnAccept = true
            };
            dialog.Initialize(_task);
            dialog.ShowDialog();
        }

        public TriggerWrapper GetTrigger(int index)
        {
            // ElementAt throws ArgumentOutOfRangeException for an index outside the trigger
            // collection.
            return new TriggerWrapper(
                _definition.Triggers,
                _definition.Triggers.ElementAt(index)
            );
        }

        public void Run()
        {
            // A never-saved task is registered first, so calling Run on a new wrapper both creates
            // and starts it.
            if (_task == null)
                Save();
            if (_task != null)
                _task.Run();
        }

        public void Save()
        {
            _definition.Principal.Id = "Author";
            _definition.Principal.LogonType = TaskLogonType.Password;

            // The compatibility level follows the running OS version through GetTaskCompatibility.
            _definition.Settings.Compatibility = GetTaskCompatibility();

            _definition.RegistrationInfo.Version = new Version(1, 3);

            // All existing actions are replaced by one ExecAction built from ApplicationName,
            // Parameters and WorkingDirectory.
            _definition.Actions.Clear();
            _definition.Actions.Add(new ExecAction(ApplicationName, Parameters, WorkingDirectory));

            // CreateOrUpdate overwrites any task with the same name in the root folder. It uses
            // the credentials from SetAccountInformation, which are null if that was never called.
            Task newTask = _service.RootFolder.RegisterTaskDefinition(
                _taskName,
                _definition,
                TaskCreation.CreateOrUpdate,
                _user,
                _password,
                TaskLogonType.Password
            );

            // The old Task is released only after registration succeeds, so a throwing
            // registration leaves the previous task and definition in place. Reloading _definition
            // afterwards makes later edits apply to what was stored.
            DisposeTask();

            _task = newTask;
            _definition = _task.Definition;
        }

        public void SetAccountInformation(string accountName, string password)
        {
            _user = accountName;
            _password = password;
        }
        #endregion Public Methods

        #region IDisposable Members
        bool _disposed;

        /// <summary>
        /// Only the held Task is disposed. The TaskService belongs to the creator of this wrapper
        /// and stays open.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (_disposed || !disposing)
                return;

            try
            {
                DisposeTask();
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
        TaskDefinition _definition;
        readonly TaskService _service;
        readonly string _taskName;
        string _password;
        string _user;
        Task _task;
        #endregion Private Data Members
    }
}
