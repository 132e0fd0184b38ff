/*
 * Manages a named memory block backed by the paging file, guarded by a named mutex and identified
 * by a global atom. The mapping carries a 4-byte size header before the payload. The pointer moves
 * past the header after mapping and back before unmapping, so Read, Write and Clear all use
 * payload offsets. Disposal deletes the atom, unmaps the view, closes the handle and disposes the
 * mutex.
 */
namespace Sage.Erp100.Launcher.Bie {
	using System;
	using System.Runtime.InteropServices;
	using System.Threading;

	using Native;

	public sealed class BieSharedMemory : IDisposable {
		private const string MutexName = @"_sm_mutex";
		private const int ErrorAlreadyExists = 183;

		private readonly string _name;
		private readonly bool _created;

		private readonly int _size;
		private Mutex _lockMutex;
		private IntPtr _handle;
		private IntPtr _data;
		private int _id;

		private bool _disposed;
		private bool _lockAquired;

		public BieSharedMemory(string name, int size) {
			if (string.IsNullOrEmpty(name)) {
				throw new ArgumentNullException("name");
			}

			if (size <= 0) {
				throw new ArgumentOutOfRangeException("size");
			}

			_name = name;
			_size = size;

			// A handle of -1 backs the mapping with the paging file. The mapping is 4 bytes larger
			// than size to hold the header.
			_handle = NativeMethods.CreateFileMapping(new IntPtr(-1), new IntPtr(0), NativeMethods.FileMapProtection.SectionCommit | NativeMethods.FileMapProtection.PageReadWrite, 0, (uint) (_size + 4), _name);
			if (_handle == IntPtr.Zero) {
				throw new ApplicationException("Failed to open file mapping.");
			}

			// The mutex name comes from the block name, so every process opening the same block
			// shares the same lock.
			_lockMutex = new Mutex(false, name + MutexName);
			_id = NativeMethods.GlobalAddAtom(_name);
			_created = !(NativeMethods.GetLastError() == ErrorAlreadyExists);

			_data = NativeMethods.MapViewOfFile(_handle, NativeMethods.FileMapAccess.FileMapAllAccess, 0, 0, new UIntPtr((uint) (_size + 4)));
			if (_data == IntPtr.Zero) {
				// If mapping fails, _data stays zero, and Write and Clear then do nothing.
				return;
			}

			// Clear runs before the pointer moves past the header, so it zeroes the first size
			// bytes starting at the header; the header is then set to size. A block not created
			// here takes its size from the header instead.
			if (_created) {
				Clear();
				Marshal.WriteInt32(_data, 0, _size);
			}
			else {
				_size = Marshal.ReadInt32(_data);
			}

			_data += 4;
		}

		~BieSharedMemory() {
			Dispose(false);
		}

		public int Write(byte[] data, int count) {
			AquireLock();
			try {
				if (_data == IntPtr.Zero) {
					return 0;
				}

				// The count is clamped to the block size, and data must hold at least count bytes.
				count = Math.Min(_size, count);
				for (int i = 0; i < count; i++) {
					Marshal.WriteByte(_data, i, data[i]);
				}

				return count;
			}
			finally {
				ReleaseLock();
			}
		}

		public byte[] Read(int count) {
			AquireLock();
			try {
				count = Math.Min(count, _size);

				byte[] data = new byte[count];
				for (int i = 0; i < count; i++) {
					data[i] = Marshal.ReadByte(_data, i);
				}

				return data;
			} finally {
				ReleaseLock();
			}
		}

		public void Clear() {
			AquireLock();
			try {
				if (_data == IntPtr.Zero) {
					return;
				}

				for (int i = 0; i < _size; i++) {
					Marshal.WriteByte(_data, i, 0);
				}
			} finally {
				ReleaseLock();
			}
		}

		public void Dispose() {
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		/// <summary>
		/// Returns at once if the lock is already held, so nested calls do not wait on themselves.
		/// An abandoned mutex still counts as acquired. Any other failure leaves the lock unheld,
		/// and the caller carries on without it.
		/// </summary>
		private void AquireLock() {
			if (_lockMutex == null || _lockAquired) {
				return;
			}

			try {
				if (!_lockAquired) {
					_lockAquired = _lockMutex.WaitOne();
				}
			} catch (AbandonedMutexException) {
				_lockAquired = true;
			} catch (Exception) {
				_lockAquired = false;
			}
		}

		/// <summary>
		/// The flag is cleared even when ReleaseMutex throws, so a later AquireLock waits again.
		/// </summary>
		private void ReleaseLock() {
			if (_lockMutex == null || !_lockAquired) {
				return;
			}

			try {
				_lockMutex.ReleaseMutex();
				_lockAquired = false;
			} catch (Exception) {
				_lockAquired = false;
			}
		}

		/// <summary>
		/// Only explicit disposal releases anything; a call from the finalizer returns at once. An
		/// atom id of 0 means no atom is held.
		/// </summary>
		private void Dispose(bool disposing) {
			if ((!disposing) || _disposed) {
				return;
			}

			try {
				if (_id > 0) {
					NativeMethods.GlobalDeleteAtom((ushort) _id);
					_id = 0;
				}

				if (_handle != IntPtr.Zero) {
					if (_data != IntPtr.Zero) {
						// Steps back over the header so the address unmapped is the one
						// MapViewOfFile returned.
						_data -= 4;
						NativeMethods.UnmapViewOfFile(_data);
						_data = IntPtr.Zero;
					}

					NativeMethods.CloseHandle(_handle);
					_handle = IntPtr.Zero;
				}

				if (_lockMutex != null) {
					if (_lockAquired) {
						ReleaseLock();
					}
					_lockMutex.Dispose();
					_lockMutex = null;
				}
			}
			finally {
				_disposed = true;
			}
		}

		public string Name {
			get { return _name; }
		}

		public bool Created {
			get { return _created; }
		}

		public int Size {
			get { return _size; }
		}

		public int Id {
			get { return _id; }
		}
	}
}
