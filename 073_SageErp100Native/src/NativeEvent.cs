/*
 * Wraps a native event handle so it can be signalled, cleared and closed once; after disposal
 * zeroes the handle, Set and Reset return false.
 */
using System;

namespace Sage.Erp100.Native
{ public sealed class NativeEvent : IDisposable
  { private bool _disposed;
    private void Dispose(bool disposing)
    { if (!disposing || _disposed) return;
      // The finally marks the object disposed even if closing throws, so later Dispose calls never
      // retry the close.
      try
      { if (_handle !=IntPtr.Zero)
        { NativeMethods.CloseHandle(_handle);
          _handle = IntPtr.Zero;
        }
      }
      finally { _disposed = true; }
    }
    public void Dispose()
    { Dispose(disposing: true);
      GC.SuppressFinalize(obj: this);
    }
    private nint _handle = IntPtr.Zero;
    /// <summary>
    /// The instance takes ownership: Dispose closes this handle.
    /// </summary>
    public NativeEvent(nint handle)
    { _handle = handle;
    }
    public bool Set()
    { if (_handle == IntPtr.Zero) return false;
      return NativeMethods.SetEvent(_handle);
    }
    public bool Reset()
    { if (_handle == IntPtr.Zero) return false;
      return NativeMethods.ResetEvent(_handle);
    }
    public bool IsValid => _handle != IntPtr.Zero;
  }
}
