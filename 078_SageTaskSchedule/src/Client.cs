/*
 * Re-registers an existing scheduled task so that it runs with password logon, a V2_1
 * compatibility setting and registration version 1.3. UpgradeTask looks the task up, edits its
 * definition in place and writes it back under the same name with the supplied credentials. It
 * returns false when no task matches.
 */
using System;
using System.Security.Principal;
using Microsoft.Win32.TaskScheduler;

namespace Sage.TaskSchedule
{
    public static class Client
    {
        public static bool UpgradeTask(string taskName, string userId, string password)
        {
            if (string.IsNullOrWhiteSpace(taskName))
                throw new ArgumentNullException(nameof(taskName));

            // The impersonation scope encloses the TaskService, so the lookup and re-registration
            // both run as the current identity; it ends only after the TaskService is disposed.
            using (WindowsIdentity.GetCurrent().Impersonate())
                using (TaskService taskService = new TaskService())
                {
                    // Passing true searches subfolders as well, so a matching name anywhere in the
                    // library is used; null means nothing matched.
                    Task task = taskService.FindTask(taskName, true);
                    if (task == null)
                        return false;

                    try
                    {
                        using (TaskSettings taskSettings = task.Definition.Settings)
                            taskSettings.Compatibility = TaskCompatibility.V2_1;
                        using (TaskPrincipal taskPrincipal = task.Definition.Principal)
                        {
                            taskPrincipal.Id = "Author";
                            taskPrincipal.LogonType = TaskLogonType.Password;
                        }
                        task.Definition.RegistrationInfo.Version = new Version(1, 3);
                        // CreateOrUpdate replaces the stored task in the task's own folder. The
                        // returned Task is disposed at once because only the registration matters.
                        using (task.Folder.RegisterTaskDefinition(taskName, task.Definition, TaskCreation.CreateOrUpdate, userId, password, TaskLogonType.Password))
                        { }
                        return true;
                    }
                    finally
                    {
                        task.Dispose();
                    }
                }
        }
    }
}
