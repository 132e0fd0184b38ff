using System;
using System.Reflection;
using System.Runtime.InteropServices;

namespace Sage.Erp100.Launcher.CoreWebView {
    /// <summary>
    /// This object should be used to store COM objects and use them just as you would normally do in vba.
    /// Methods and properties are invoked late-bound; returned COM objects are wrapped in a ComObject.
    /// </summary>
    [ComVisible(true)]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    public sealed class ComObject : IDisposable {
        #region Binding flags

        /// <summary>
        /// Member names are matched without regard to case, as in VBA late binding.
        /// </summary>
        private const BindingFlags MethodBindingFlags = BindingFlags.IgnoreCase | BindingFlags.InvokeMethod;
        private const BindingFlags GetPropertyBindingFlags = BindingFlags.IgnoreCase | BindingFlags.GetProperty;
        private const BindingFlags SetPropertyBindingFlags = BindingFlags.IgnoreCase | BindingFlags.SetProperty;

        #endregion

        #region Private members

        /// <summary>
        /// COM Object that we want to call/set/get the properties and methods.
        /// </summary>
        private object _object;
        /// <summary>
        /// Flag to know whether or not we have disposed the object.
        /// </summary>
        private bool _disposed;

        /// <summary>
        /// Disposes the object.
        /// </summary>
        /// <param name="disposing"></param>
        private void Dispose(bool disposing) {
    // ReSharper disable once RedundantNameQualifier
            if (_disposed || !disposing) {
                // Finalizer-path calls do nothing. COM release happens only on explicit Dispose.
                return;
            }

            try {
                if (_object == null) {
                    return;
                }

                // Subscribers see the wrapped object before it is released.
                if (OnDispose != null) {
                    OnDispose(this, EventArgs.Empty);
                }

                try {
                    // Drops every runtime reference to the COM object, not just one. Release
                    // errors are swallowed and the field is cleared regardless.
                    Marshal.FinalReleaseComObject(_object);
                } catch {
                } finally {
                    _object = null;
                }
            } finally {
                // Set even when there is nothing to release, so later calls return at once.
                _disposed = true;
            }
        }

        #endregion

        #region Constructors

        /// <summary>
        /// Constructor using the ProgId of the com object we want to instantiate.
        /// </summary>
        public ComObject(string programmaticId) {
            // Throws when the ProgId is not registered, instead of passing null to CreateInstance.
            _object = Activator.CreateInstance(Type.GetTypeFromProgID(programmaticId, true));
        }

        /// <summary>
        /// Constructor using the ClassId of the com object we want to instantiate.
        /// </summary>
        /// 
        public ComObject(Guid classId) {
            _object = Activator.CreateInstance(Type.GetTypeFromCLSID(classId, true));
        }


        /// <summary>
        /// Constructor for already initialized COM objects.
        /// </summary>
        /// <param name="obj">Valid, non-null COM Object.</param>
        /// <exception cref="InvalidComObjectException">
        /// The COM object isn't valid or is null.
        /// </exception>
        public ComObject(MarshalByRefObject obj) {
            // Only real COM objects are accepted. Plain managed objects are rejected as well as
            // null.
            if (obj == null || !Marshal.IsComObject(obj)) {
                throw new InvalidComObjectException();
            }

            _object = obj;
        }


        /// <summary>
        /// Constructor for already initialized COM objects.
        /// </summary>
        /// <param name="obj">Valid, non-null COM Object.</param>
        /// <exception cref="InvalidComObjectException">
        /// The COM object isn't valid or is null.
        /// </exception>
        public ComObject(object obj) {
            if (obj == null || !Marshal.IsComObject(obj)) {
                throw new InvalidComObjectException();
            }

            _object = obj;
        }

        #endregion

        #region Public methods

        /// <summary>
        /// Call a method of the COM object. If the result is a COM object, it wraps
        /// the COM object into a ComObject object.
        /// </summary>
        /// <param name="methodName">Method name.</param>
        /// <param name="parameters"></param>
        /// <returns>Returns the resulting object of the call.</returns>
        /// <remarks>
        /// This method is not thread safe to changes in the COM object.
        /// </remarks>
        public object Call(string methodName, params object[] parameters) {
            // Any COM result is wrapped so the script can keep calling through it. The caller then
            // owns that wrapper and its release. Other values return as they are.
            object tmpObject = _object.GetType().InvokeMember(methodName, MethodBindingFlags, null, _object, parameters);

            if (tmpObject != null && Marshal.IsComObject(tmpObject)) {
                return new ComObject(tmpObject);
            }

            return tmpObject;
        }

        /// <summary>
        /// Get the value of a property
        /// </summary>
        public object Get(string propertyName) {
            object tmpObject = _object.GetType().InvokeMember(propertyName, GetPropertyBindingFlags, null, _object, null);

            if (tmpObject != null && Marshal.IsComObject(tmpObject)) {
                return new ComObject(tmpObject);
            }

            return tmpObject;
        }

        /// <summary>
        /// Set the value of a property
        /// </summary>
        public void Set(string propertyName, object value) {
            // The value is passed as a one-element argument array, as InvokeMember expects for a
            // property set.
            _object.GetType().InvokeMember(propertyName, SetPropertyBindingFlags, null, _object, new[] {value});
        }

        /// <summary>
        /// Closes and releases any COM Object.
        /// </summary>
        public void Close() {
            // Alias of Dispose for scripts that expect Close.
            Dispose();
        }

        /// <summary>
        /// Closes and releases any COM Object.
        /// </summary>
        public void Dispose() {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        #endregion

        /// <summary>
        /// Event that gets raised when the object is being disposed.
        /// </summary>
        public event EventHandler OnDispose;

        /// <summary>
        /// Gets or sets the value of the property.
        /// </summary>
        public object this[string propertyName] {
            // Same behaviour as Get and Set, exposed as an indexer for script property syntax.
            get {
                object tmpObject = _object.GetType().InvokeMember(propertyName, GetPropertyBindingFlags, null, _object, null);

                if (tmpObject != null && Marshal.IsComObject(tmpObject)) {
                    return new ComObject(tmpObject);
                }

                return tmpObject;
            }
            set { _object.GetType().InvokeMember(propertyName, SetPropertyBindingFlags, null, _object, new[] {value}); }
        }
    }
}
