/*
 * Holds the one native environment handle that every file is opened against, created and
 * registered in the static constructor before the class is first used. Each property is a thin get
 * or set of one environment mode on that handle: flags pass as 0 or 1, numbers and enum values as
 * the pointer value, and strings as ANSI pointers. The settings belong to this shared handle, so a
 * change made for one file applies to all files opened through it.
 */
using System;
using System.Runtime.InteropServices;
using Sage.Pvx.File.Enums;
using Sage.Pvx.File.Native;

namespace Sage.Pvx.File
{
    public static class PvxEnvironment
    {
        private const string RegistrationKey = "AAAAAAAAAAAAAAAAAAAAA";
        private const int RegistrationNumber = 74340;
        private static readonly bool _registered;

        /// <summary>
        /// The string is copied into unmanaged ANSI memory for the call and freed in finally, even
        /// if the native call throws.
        /// </summary>
        private static void SetEnvironmentString(int mode, string value)
        {
            var stringPointer = Marshal.StringToHGlobalAnsi(value);
            try
            {
                NativeMethods.SetEnvironmentMode(Handle, mode, stringPointer);
            }
            finally
            {
                Marshal.FreeHGlobal(stringPointer);
            }
        }

        /// <summary>
        /// If allocation returns a zero handle, registration is skipped and Registered stays false,
        /// while Handle is still exposed as zero.
        /// </summary>
        static PvxEnvironment()
        {
            Handle = NativeMethods.AllocEnvironment();
            if (Handle == IntPtr.Zero)
            {
                return;
            }
            NativeMethods.Register(Handle, RegistrationKey, RegistrationNumber);
            _registered = true;
        }

        public static IntPtr Handle { get; }

        /// <summary>
        /// PvxBaseFile.Initialize sets this to true whenever a file opens, overriding an earlier
        /// false.
        /// </summary>
        public static bool BurstMode
        {
            get
            {
                return NativeMethods.GetEnvironmentMode(Handle,
                    (int) PvxEnvironmentMode.BurstMode).ToInt32() != 0;
            }
            set
            {
                NativeMethods.SetEnvironmentMode(Handle,
                    (int) PvxEnvironmentMode.BurstMode, new IntPtr(value ? 1 : 0));
            }
        }

        public static bool DirtyRead
        {
            get
            {
                return NativeMethods.GetEnvironmentMode(Handle,
                    (int) PvxEnvironmentMode.DirtyRead).ToInt32() != 0;
            }
            set
            {
                NativeMethods.SetEnvironmentMode(Handle,
                    (int) PvxEnvironmentMode.DirtyRead, new IntPtr(value ? 1 : 0));
            }
        }

        public static LockMode LockMode
        {
            get
            {
                return (LockMode) (int) NativeMethods.GetEnvironmentMode(Handle,
                    (int) PvxEnvironmentMode.LockMode);
            }
            set
            {
                NativeMethods.SetEnvironmentMode(Handle,
                    (int) PvxEnvironmentMode.LockMode, new IntPtr((int) value));
            }
        }

        public static bool ReadOnly
        {
            get
            {
                return NativeMethods.GetEnvironmentMode(Handle,
                    (int) PvxEnvironmentMode.ReadOnly).ToInt32() != 0;
            }
            set
            {
                NativeMethods.SetEnvironmentMode(Handle,
                    (int) PvxEnvironmentMode.ReadOnly, new IntPtr(value ? 1 : 0));
            }
        }

        public static int MaxMemory
        {
            get
            {
                return NativeMethods.GetEnvironmentMode(Handle,
                    (int) PvxEnvironmentMode.MaxMemory).ToInt32();
            }
            set
            {
                NativeMethods.SetEnvironmentMode(Handle,
                    (int) PvxEnvironmentMode.MaxMemory, new IntPtr(value));
            }
        }

        /// <summary>
        /// The setter also changes the process's current directory when the value is non-empty, so
        /// relative paths in managed code follow the native setting; null or empty updates only the
        /// native side.
        /// </summary>
        public static string WorkingDirectory
        {
            get
            {
                return Marshal.PtrToStringAnsi(NativeMethods.GetEnvironmentMode(Handle,
                    (int) PvxEnvironmentMode.WorkingDirectory));
            }
            set
            {
                SetEnvironmentString((int) PvxEnvironmentMode.WorkingDirectory, value);
                if (!string.IsNullOrEmpty(value))
                {
                    System.IO.Directory.SetCurrentDirectory(value);
                }
            }
        }

        public static string Prefix
        {
            get
            {
                return Marshal.PtrToStringAnsi(NativeMethods.GetEnvironmentMode(Handle,
                    (int) PvxEnvironmentMode.FilePrefix));
            }
            set
            {
                SetEnvironmentString((int) PvxEnvironmentMode.FilePrefix, value);
            }
        }

        /// <summary>
        /// Reports whether the static constructor completed registration.
        /// </summary>
        public static bool Registered
        {
            get
            {
                var h = Handle;
                return _registered;
            }
        }
    }
}
