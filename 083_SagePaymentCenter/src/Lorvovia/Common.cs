using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;

using Sage.PaymentCenter.Lorvovia.Native;


namespace Sage.PaymentCenter.Lorvovia
{
    internal static class Common
    {
        /// <summary>
        /// Sends information to a window.
        /// </summary>
        /// <param name="handle">The window parent.</param>
        /// <param name="message">The message.</param>
        /// <param name="data">The data</param>
        public static bool SendLauncherData(IntPtr handle, int message, string data)
        {
            // Returns false without sending when no launcher window is found or the handle no
            // longer names a window.
            if (handle == IntPtr.Zero || !NativeMethods.IsWindow(handle))
                return false;

            // ASCII encoding means every character outside 0-127 is sent as a replacement byte.
            byte[] bytes = data == null
                ? null
                : Encoding.ASCII.GetBytes(data);

            // The message id travels in dwData so the receiver can tell submissions from dashboard
            // requests; a null payload is sent as zero length with a zero pointer.
            COPYDATASTRUCT cds = new COPYDATASTRUCT
            {
                dwData = new IntPtr(message),
                cbData = bytes == null
                    ? 0
                    : bytes.Length,
                lpData = bytes == null
                    ? new IntPtr(0)
                    : Marshal.AllocHGlobal(bytes.Length)
            };

            // The unmanaged buffer is freed in finally so it is released even if the send throws.
            try
            {
                if (bytes != null)
                    Marshal.Copy(bytes, 0, cds.lpData, bytes.Length);

                // SendMessage is synchronous, so the buffer stays valid until the receiver has
                // handled WM_COPYDATA.
                NativeMethods.SendCopyData(handle, Constants.WmCopydata, NativeMethods.GetDesktopWindow(), ref cds);
            }
            finally
            {
                if (bytes != null)
                    Marshal.FreeHGlobal(cds.lpData);
            }

            return true;
        }

        /// <summary>
        /// Creats an event.
        /// </summary>
        /// <param name="eventName">The event name.</param>
        /// <returns>A wrapper class to the native event created.</returns>
        public static NativeEvent CreateEvent(string eventName)
        {
            return new NativeEvent(NativeMethods.CreateEvent(eventName));
        }

        /// <summary>
        /// Gets the base exception.
        /// </summary>
        /// <param name="exception">The exception.</param>
        /// <returns>The root exception description.</returns>
        public static Exception GetRootException(Exception exception)
        {
            // A null input yields a generic exception rather than null, so callers can always
            // throw the result.
            if (exception == null)
                throw new ApplicationException("An unknown exception occurred.");

            // Walks to the innermost exception; an AggregateException from a task unwraps to its
            // first inner cause.
            while (true)
            {
                if (exception.InnerException == null)
                    break;

                exception = exception.InnerException;
            }

            return exception;
        }

        /// <summary>
        /// Gets the first non-empty value of a window property among the top-level windows.
        /// </summary>
        /// <returns>The property value, or zero if none is set.</returns>
        public static IntPtr GetSystemProp(string propertyName)
        {
            // Windows are collected first and queried afterwards, so GetProp is not called from
            // inside the enumeration callback.
            List<IntPtr> handles = new List<IntPtr>();
            NativeMethods.EnumWindows(delegate (IntPtr hWnd, IntPtr lParam)
            {
                handles.Add(hWnd);
                return true;

            }, IntPtr.Zero);

            // Returns the property of the first window in enumeration order that has it set, or
            // IntPtr.Zero when none does.
            return handles
                .Select(handle => NativeMethods.GetProp(handle, propertyName))
                .Where(property => property != IntPtr.Zero)
                .FirstOrDefault();
        }
    }
}
