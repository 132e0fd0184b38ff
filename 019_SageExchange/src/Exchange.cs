/*
 * Makes sure a SageExchange.exe process is running in the caller's Windows session, starting it
 * under the caller's own token when it is not. EnsureRunning first reads the executable path from
 * the 32-bit view of HKLM. It then calls CloseNonSession, which kills SageExchange instances in
 * other sessions only when the caller itself is in session 0. Next, IsRunning looks for an
 * instance in the caller's session. Only if none is found and the file exists does it call
 * ProcessAsUser.StartAsCurrentUser. That method duplicates the current process token, creates the
 * process with it, closes every native handle it received and returns a managed Process found by
 * ID.
 */
namespace Sage.Exchange
{
    using System.Runtime.InteropServices;
    using System;
    using System.Diagnostics;
    using Microsoft.Win32;
    using System.Security.Principal;
    using System.IO;
    using System.ComponentModel;

    static class ProcessAsUser
    {
        /// <summary>
        /// Passed to DuplicateTokenEx as the impersonation level and the token type;
        /// CreateProcessAsUser needs a primary token, which TokenPrimary requests.
        /// </summary>
        const int SecurityImpersonation = 2;
        const int TokenPrimary = 1;

        /// <summary>
        /// Filled in by CreateProcessAsUser; the caller owns both handles in it, and
        /// StartAsCurrentUser closes them in its finally block.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        private struct PROCESS_INFORMATION
        {
            public IntPtr hProcess;
            public IntPtr hThread;
            public int dwProcessId;
            public int dwThreadId;
        }
        [StructLayout(LayoutKind.Sequential)]
        private struct SECURITY_ATTRIBUTES
        {
            public int nLength;
            public IntPtr lpSecurityDescriptor;
            public bool bInheritHandle;
        }


        /// <summary>
        /// Sequential layout must match the native startup structure field for field, because it is
        /// passed by reference; with no CharSet given its strings marshal as ANSI, which matches
        /// the Ansi import of CreateProcessAsUser.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        private struct STARTUPINFO
        {
            public int cb;
            public string lpReserved;
            public string lpDesktop;
            public string lpTitle;
            public int dwX;
            public int dwY;
            public int dwXSize;
            public int dwYSize;
            public int dwXCountChars;
            public int dwYCountChars;
            public int dwFillAttribute;
            public int dwFlags;
            public short wShowWindow;
            public short cbReserved2;
            public IntPtr lpReserved2;
            public IntPtr hStdInput;
            public IntPtr hStdOutput;
            public IntPtr hStdError;
        }

        [DllImport("advapi32.dll", CharSet = CharSet.Auto, SetLastError = true)]
        private static extern bool DuplicateTokenEx(
            IntPtr hExistingToken,
            int dwDesiredAccess,
            IntPtr lpTokenAttributes,
            int ImpersonationLevel,
            int TokenType,
            ref IntPtr phNewToken);

        [DllImport("kernel32.dll", CharSet = CharSet.Auto, SetLastError = true)]
        private static extern bool CreatePipe(
            ref IntPtr hReadPipe,
            ref IntPtr hWritePipe,
            ref SECURITY_ATTRIBUTES lpPipeAttributes,
            int nSize);

        /// <summary>
        /// CharSet.Ansi binds the ANSI entry point, so commandLine is marshalled as an ANSI string;
        /// SetLastError lets Marshal.GetLastWin32Error report why a call failed.
        /// </summary>
        [DllImport("advapi32.dll", SetLastError = true, CharSet = CharSet.Ansi)]
        private static extern bool CreateProcessAsUser(
            IntPtr hToken,
            string lpApplicationName,
            string lpCommandLine,
            IntPtr lpProcessAttributes,
            IntPtr lpThreadAttributes,
            bool bInheritHandles,
            int dwCreationFlags,
            IntPtr lpEnvironment,
            string lpCurrentDirectory,
            ref STARTUPINFO lpStartupInfo,
            ref PROCESS_INFORMATION lpProcessInformation);

        [DllImport("kernel32.dll", CharSet = CharSet.Auto, SetLastError = true)]
        private static extern bool CloseHandle(
            IntPtr hObject);

        /// <summary>
        /// Starts commandLine under a primary copy of the current process token and returns a
        /// Process for it, throwing Win32Exception if either native call fails. Because
        /// lpApplicationName is null, the executable is taken from the first token of commandLine,
        /// so a path with spaces must be quoted, as EnsureRunning does.
        /// </summary>
        public static Process StartAsCurrentUser(
            string commandLine,
            bool createNoWindow)
        {
            PROCESS_INFORMATION pi = new PROCESS_INFORMATION();
            STARTUPINFO si = new STARTUPINFO();
            IntPtr p = IntPtr.Zero;
            Process proc;
            try
            {
                // Copies the current identity's token, with access mask 0x10000000, into a new
                // primary token in p; the finally block closes it.
                if (!DuplicateTokenEx(
                        WindowsIdentity.GetCurrent().Token,
                        0x10000000,
                        IntPtr.Zero,
                        SecurityImpersonation,
                        TokenPrimary,
                        ref p))
                {
                    throw new Win32Exception(Marshal.GetLastWin32Error());
                }

                // cb tells the native side the size of the structure it receives, so it must be
                // set before the call.
                si.cb = Marshal.SizeOf(si);
                si.lpDesktop = string.Empty;
                si.dwFlags = 0;

                int dwCreationFlags = 0;
                // Sets the 0x08000000 creation flag only when createNoWindow is true;
                // EnsureRunning passes false, so flags stay 0 there.
                if (createNoWindow) dwCreationFlags |= 0x08000000;

                // A null environment and a null current directory make the child inherit the
                // caller's environment and directory; bInheritHandles true lets it inherit this
                // process's inheritable handles.
                if (!CreateProcessAsUser(
                    p,
                    null,
                    commandLine,
                    IntPtr.Zero,
                    IntPtr.Zero,
                    true,
                    dwCreationFlags,
                    IntPtr.Zero,
                    null,
                    ref si,
                    ref pi))
                {
                    throw new Win32Exception(Marshal.GetLastWin32Error());
                }

                // The Process is looked up by ID rather than built from pi.hProcess, so the native
                // handles can be closed below; if the child has already exited, this lookup throws
                // ArgumentException.
                proc = Process.GetProcessById(pi.dwProcessId);
            }
            finally
            {
                // Runs on success and on both failure paths; a handle is closed only if it was
                // filled in, so a failed DuplicateTokenEx closes nothing.
                if (p != IntPtr.Zero)
                    CloseHandle(p);

                if (pi.hThread != IntPtr.Zero)
                    CloseHandle(pi.hThread);

                if (pi.hProcess != IntPtr.Zero)
                    CloseHandle(pi.hProcess);
            }
            return proc;
        }


    }
    public class Desktop
    {
        const string SageExchangeRegKey = @"SOFTWARE\Sage Payment Solutions\Application Deployment\Applications\26A46608D5AA4BF6BA5D5EEA1376D09A";
        const string SageExchangeLegacyExe = "SageExchangeLegacyServer.exe";
        const string SageExchangeExe = "SageExchange.exe";
        const string ExePath = "ExePath";

        /// <summary>
        /// Returns the ExePath value, or an empty string when the key cannot be opened or read: a
        /// missing key makes OpenSubKey return null, and the exception from using it is caught
        /// here. A value that is not a string gives null.
        /// </summary>
        static string GetExeFilePath()
        {
            try
            {
                using (RegistryKey localKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry32))
                {
                    using (RegistryKey key = localKey.OpenSubKey(SageExchangeRegKey, false))
                    {
                        return key.GetValue(ExePath) as string;
                    }
                }
            }
            catch
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// Kills SageExchange.exe and SageExchangeLegacyServer.exe processes in sessions other than
        /// session, but only when session is 0; in any other session the loop matches names and
        /// kills nothing. Names are compared ordinally and case-sensitively, and a process whose
        /// MainModule can't be read throws and is skipped by the empty catch.
        /// </summary>
        static void CloseNonSession(int session)
        {
            var processes = Process.GetProcesses();
            for (int i = 0; i < processes.Length; ++i)
            {
                try
                {
                    string name = Path.GetFileName(processes[i].MainModule.FileName);
                    if (string.Equals(name, SageExchangeExe) ||
                        string.Equals(name, SageExchangeLegacyExe))
                    {
                        if (processes[i].SessionId == session)
                            continue;

                        if (session == 0)
                        {
                            processes[i].Kill();
                            // Waits at most one second per killed process, so a slow exit can't
                            // stall the loop.
                            processes[i].WaitForExit(1000);
                        }
                    }
                }
                catch { }
            }
        }
        /// <summary>
        /// True as soon as a SageExchange.exe process is found in the given session; the legacy
        /// server name is not checked here. Unreadable processes are skipped.
        /// </summary>
        static bool IsRunning(int session)
        {
            var processes = Process.GetProcesses();
            for (int i = 0; i < processes.Length; ++i)
            {
                try
                {
                    if (processes[i].SessionId != session)
                        continue;

                    string name = Path.GetFileName(processes[i].MainModule.FileName);
                    if (string.Equals(name, SageExchangeExe))
                        return true;
                }
                catch { }
            }

            return false;
        }
        /// <summary>
        /// The order matters: CloseNonSession runs before IsRunning, so a session-0 caller clears
        /// other sessions first. An empty or null path makes File.Exists return false, and any
        /// failure to start is turned into false.
        /// </summary>
        public static bool EnsureRunning()
        {
            int session = Process.GetCurrentProcess().SessionId;
            string exe = GetExeFilePath();

            CloseNonSession(session);
            if (IsRunning(session))
                return true;

            if (!File.Exists(exe))
                return false;

            try
            {
                return ProcessAsUser.StartAsCurrentUser("\"" + exe + "\"", false) != null;
            }
            catch
            {
                return false;
            }
        }
    }
}
