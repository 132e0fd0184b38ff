namespace System {
    using System.Globalization;
    using System.Reflection;
    using System.Runtime.InteropServices;

    /// <summary>
    ///     <para>This Sage defines a simple wrapper for accessing Components COM object from Sage script code.
    ///           It lets the programmer invoke methods, get/set properties, and dispose objects.</para>
    /// </summary>
    /// <remarks>
    ///     <para>It should be noted that programmers are encouraged to use Sage Objects in place of
    ///           Components COM objects when possible.  In a practical sense, the Sage Objects using Microsoft.Sage.Sage.Object.ObjectRef
    ///           class uses reflection to perform dynamic invocation just like what is found here in the
    ///           ComObject class, but by design, Sage Object exposes the object's methods and properties
    ///           statically so that everything is tightly bound (i.e., strongly typed), which provides
    ///           a safer programming model.</para>
    /// </remarks>
    public sealed class ComObject : IDisposable {
        private readonly bool _oneShot;												// indicates whether the underlying COM object should be disposed after calling a method or property.  See the System.ComObject.#ctor(System.Object,System.Boolean) constructor for more details.
        private object _object;                                                     // holds the object referred to
        private readonly Type _objectType;											    // holds the type of the _object for performing invocation
        private bool _disposed;														// indicates whether the object has been disposed or not
        private const BindingFlags MethodBindingFlags = BindingFlags.IgnoreCase | BindingFlags.InvokeMethod;
        private const BindingFlags GetPropertyBindingFlags = BindingFlags.IgnoreCase | BindingFlags.GetProperty;
        private const BindingFlags SetPropertyBindingFlags = BindingFlags.IgnoreCase | BindingFlags.SetProperty;
        //================================= DecRefCountToZero =================================
        	//	Description:	
        	//		Helper function to invoke Release() once to drop the
        	//		reference added by GetIUnknownForObject.
        	//	Arguments:		None.
        	//	Return Value:	None.
        	//
        	//=====================================================================================
        private void DecRefCountToZero() {
            // Plain managed objects have no reference count to drop, so only a runtime callable
            // wrapper goes through the Release below.
            if (!Marshal.IsComObject(_object))
                return;

            unchecked {
                try {
                    // GetIUnknownForObject adds one reference of its own, so the call below
                    // releases that reference only.
                    IntPtr intPointer = Marshal.GetIUnknownForObject(_object);
                    // References held by the runtime wrapper and other clients are left to
                    // FinalReleaseComObject and their owners.
                    Marshal.Release(intPointer);
                }
                catch { // in case we get the 0x80070006 exception that says, "The handle is invalid."
                }
            }
        }

        //====================================== Dispose ======================================
        /// <summary>
        ///     Disposes the underlying COM object encapsulated by the System.ComObject.
        /// </summary>
        /// <param name="disposing">
        ///     A Boolean value indicating whether this method was called by the programmer.
        ///     This method must not be called by the programmer directly, use the System.ComObject.Dispose()
        ///     method instead.  Nothing is released unless disposing is true.
        /// </param>
        private void Dispose(bool disposing) {
            // Dispose runs at most once, and only on the Dispose(true) path. A second Dispose, or
            // a Call made after a one-shot Dispose, does nothing here.
            if (_disposed || ! disposing) return;

            try {
                // A null _object still reaches the outer finally, so the wrapper is marked
                // disposed without anything being released.
                if (_object == null) return;
                try {
                    // DecRefCountToZero takes and drops one reference of its own. References that other clients
                    // (VBScript's or JavaScript's SafeArrays, for example) still hold are left to them, so such an
                    // object stays in memory until they release it.
                    DecRefCountToZero();

                    // This releases the runtime wrapper's references; any exception it throws falls
                    // to the catch below, and _object is still cleared.
                    Marshal.FinalReleaseComObject(_object);
                }
                catch {
                    // A ComObject under certain circumstances, using SafeArrays with VB* Javascript, for example, won't
                    // release and therefore is exempt to being a COM object.  But Marshal.IsComObject returns TRUE still.
                    // In this circumstance passing the _object to FinalReleaseComObject will throw an exception, which
                    // is ignored here so that the object is still considered released.
                    _object = null;
                }
                finally {
                    // _object is cleared on both the success and the failure path, so Object
                    // returns null once Dispose has run.
                    _object = null;
                }
            }
            finally {
                // Setting the flag in a finally marks the wrapper disposed even when release
                // throws or _object was already null.
                _disposed = true;
            }
        }
        //==================================== constructors ===================================
        /// <summary>
        ///     Constructs a new System.ComObject object from a COM ProgID.
        /// </summary>
        /// <param name="programmaticId">
        ///     A COM ProgID used to identify the component.
        /// </param>
        public ComObject(string programmaticId) {
            // Passing true makes an unregistered ProgID throw instead of returning null, so
            // CreateInstance never receives a null type.
            _object = Activator.CreateInstance(Type.GetTypeFromProgID(programmaticId, true));
            _objectType = _object.GetType();
        }

        /// <summary>
        ///     Constructs a new System.ComObject object from a COM ClassId.
        /// </summary>
        /// <param name="classId">
        ///     A COM ClassId used to identify the component.
        /// </param>
        public ComObject(Guid classId) {
            // As with the ProgID constructor, true makes an unknown class id throw rather than
            // hand a null type on.
            _object = Activator.CreateInstance(Type.GetTypeFromCLSID(classId, true));
            _objectType = _object.GetType();
        }

        /// <summary>
        ///     Constructs a new System.ComObject object from a Component Object Model (COM) <paramref name="obj"/>
        /// </summary>
        /// <param name="obj">
        ///     A Component Object Model (COM) obj to be wrapped by System.ComObject.
        /// </param>
        public ComObject(MarshalByRefObject obj) {
            // Only COM objects are accepted, so Dispose always has a reference count to take down.
            if (obj == null || !Marshal.IsComObject(obj)) throw new InvalidComObjectException();

            _object = obj;
            _objectType = _object.GetType();
        }
        /// <summary>
        ///     Constructs a new System.ComObject object from a Component Object Model (COM) <paramref name="obj"/>
        /// </summary>
        /// <param name="obj">
        ///     A Component Object Model (COM) obj to be wrapped by System.ComObject.
        /// </param>
        public ComObject(object obj) {
            if (obj == null || !Marshal.IsComObject(obj)) throw new InvalidComObjectException();

            _object = obj;
            _objectType = _object.GetType();
        }
        /// <summary>
        ///     only the method Call, and the get/set properties automatically dispose of the underlying COM object
        ///     after completion of call.  As the programmer it is expected that if you rely on this behaviour that
        ///     you don't access the object after for properties or the object is out of scope (through Dispose
        ///     since your code can end up fighting the garbage collector).
        /// </summary>
        /// <param name="obj">
        ///     A Component Object Model (COM) obj to be wrapped by System.ComObject.
        /// </param>
        /// <param name="oneShot">
        ///     A flag indicating whether the object should be disposed after the call has completed.
        /// </param>
        public ComObject(object obj, bool oneShot) {
            if (obj == null || !Marshal.IsComObject(obj)) throw new InvalidComObjectException();

            _object = obj;
            _objectType = _object.GetType();

            // The other constructors leave _oneShot false, so their objects are released only
            // through an explicit Dispose.
            _oneShot = oneShot;
        }
        //================================ methods ================================
        /// <summary>
        ///     Calls a named method on the COM object encapsulated by the System.ComObject. <para/>
        /// </summary>
        /// <param name="methodName">
        ///     The name of the method to invoke.
        ///     
        ///     also 
        ///          While you can find documentation on which methods respond to which arguments they include, 
        ///          it is often important to remember that COM components for the Sage Script-safe interface are 
        ///          designed so that the parameters to a method can be passed, by value, without worrying which
        ///          "type" each parameter has been declared.  Furthermore, some parameters can be omitted.
        /// </param>
        /// <param name="parameters">
        ///     An array of arguments that will be passed to the method and are expected to be returned from
        ///     the call by reference.
        /// </param>
        public object Call(string methodName, params object[] parameters) {
            try {
                // With no arguments there is nothing to mark as by-reference, so the call skips
                // the modifiers.
                if (parameters.Length == 0) return _objectType.InvokeMember(methodName, MethodBindingFlags, null, _object, parameters);
                ParameterModifier modifier = new ParameterModifier(parameters.Length);
                // Every argument is marked by-reference, so values the COM method writes back come
                // out in the parameters array.
                for (int i = 0; i < parameters.Length; i++) modifier[i] = true;
                ParameterModifier[] modifiers = {modifier};
                // The empty named-parameter array means all arguments bind by position.
                return _objectType.InvokeMember(methodName, MethodBindingFlags, null, _object, parameters, modifiers, CultureInfo.CurrentCulture, new string[] {});

            }
            finally {
                // see the documentation for the ComObject(object, bool) constructor for
                // information on what OneShot does.
                if (_oneShot) Dispose();
            }
        }
        //================================ properties ================================
        /// <summary>
        ///     Gets or sets a named property on the COM object encapsulated by the System.ComObject.
        /// </summary>
        /// <param name="propertyName">
        ///     The name of the property to get or set.
        /// </param>
        public object this[string propertyName] {
            get {
                try {
                    // A property read passes null as its arguments, which means no index
                    // arguments.
                    return _objectType.InvokeMember(propertyName, GetPropertyBindingFlags, null, _object, null);
                }
                finally {
                    // In one-shot mode the object is released even when the get throws, so the
                    // wrapper cannot be used again after one access.
                    if (_oneShot) Dispose();
                }
            }
            set {
                try {
                    // The new value goes in as the single argument, and no index arguments are
                    // supported.
                    _objectType.InvokeMember(propertyName, SetPropertyBindingFlags, null, _object, new object[] {value});
                }
                finally {
                    if (_oneShot) Dispose();
                }
            }
        }

        /// <summary>
        ///     Gets the underlying COM object encapsulated by the System.ComObject.
        /// </summary>
        public object Object {
            get { return _object; }
        }
        //============================== interface implementations ==============================
        #region IDisposable
        /// <summary>
        ///     Disposes the underlying COM object encapsulated by the System.ComObject.
        ///     The object must not be accessed from the caller after Dispose has been called.
        /// </summary>
        public void Dispose() {
            Dispose(true);
            // Disposal already released everything, so a finalizer pass would have nothing left to
            // do.
            GC.SuppressFinalize(this);
        }
        #endregion // IDisposable
    }
}
