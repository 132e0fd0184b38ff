/*
 * Wraps a native event handle and owns it. Dispose closes the handle once and zeroes it, after
 * which Set and Reset return false without a native call. WaitOne forwards to WaitForSingleObject.
 */
using System;


namespace Sage.PaymentCenter.Lorvovia.Native
{
    public sealed class NativeEvent : IDisposable
    {
        private IntPtr _handle = IntPtr.Zero;


        public NativeEvent(IntPtr handle)
        {
            _handle = handle;
        }

        private bool _disposed;
        /// <summary>
        /// Repeat calls are no-ops via _disposed, which the finally block sets even if CloseHandle
        /// throws.
        /// </summary>
        void Dispose(bool disposing)
        {
            if (!disposing || _disposed)
                return;

            try
            {
                if (_handle != IntPtr.Zero)
                {
                    NativeMethods.CloseHandle(_handle);
                    _handle = IntPtr.Zero;
                }
            }
            finally { _disposed = true; }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }


        public bool Set()
        {
            if (_handle == IntPtr.Zero)
                return false;

            return NativeMethods.SetEvent(_handle);
        }


        public bool Reset()
        {
            if (_handle == IntPtr.Zero)
                return false;

            return NativeMethods.ResetEvent(_handle);
        }


        public bool WaitOne(int timeout)
        {
            return NativeMethods.WaitForSingleObject(_handle, timeout);
        }


        public IntPtr Handle
        {
            get { return _handle; }
        }

        /// <summary>
        /// True only while a handle is held, so both a zero handle passed in and a disposed
        /// instance read false.
        /// </summary>
        public bool IsValid
        {
            get { return _handle != IntPtr.Zero; }
        }
    }
}
