/*
 * Wraps a COM object and lets C# `dynamic` code call its methods and read or write its properties
 * through late-bound, case-insensitive `Type.InvokeMember`. The object can come from a Type, a
 * ProgID, a CLSID or an existing COM object. Arguments and values that are themselves
 * `IPvxDynamic` wrappers are unwrapped before each call. Returned COM objects are wrapped in a new
 * `PvxDynamic`, so chained member access keeps working. `PvxDynamicBinder` reads the C# runtime
 * binder by reflection to learn which arguments were passed `ref` or `out`. Construction and
 * method-call failures are rethrown as `PvxDynamicException` carrying the member name.
 */
using System.Dynamic;
using System.Reflection;
using System;
using System.Runtime.Serialization;
using System.Runtime.InteropServices;
using System.Linq;
using System.Collections.Generic;
using OITest.Interfaces;

namespace OITest
{
    [Serializable]
    public class PvxDynamicException : Exception
    {
        protected PvxDynamicException(SerializationInfo serializationInfo, StreamingContext streamingContext)
            : base(serializationInfo, streamingContext)
        {
        }
        public PvxDynamicException()
            :base()
        {
        }
        public PvxDynamicException(string message)
            : base(message)
        {
        }
        public PvxDynamicException(string message, Exception innerException)
            : base(message, innerException)
        {
        }
        /// <summary>
        /// The message comes from the innermost exception via `GetBaseException`, while the full
        /// chain is kept as the inner exception. For that reason this overload needs a non-null
        /// `innerException`; the four-argument overload is the one called with null.
        /// </summary>
        public PvxDynamicException(string memberName, bool isProperty, Exception innerException)
            : base(innerException.GetBaseException().Message, innerException)
        {
            this.MemberName = memberName;
            this.IsProperty = isProperty;
        }
        public PvxDynamicException(string message, string memberName, bool isProperty, Exception innerException)
            : base(message, innerException)
        {
            this.MemberName = memberName;
            this.IsProperty = isProperty;
        }
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        public string MemberName { get; private set; }
        
        public bool IsProperty { get; private set; }
    }
    /// <summary>
    /// Finds out, per call, which dynamic arguments were written with `ref` or `out`, by reading
    /// non-public argument-info flags from the C# binder object.
    /// </summary>
    public static class PvxDynamicBinder
    {
        /// <summary>
        /// Cleared after the first reflection failure, so later calls skip reflection and mark
        /// every argument by-ref at once.
        /// </summary>
        private static bool _valid = true;
        private const string BinderInterface = "ICSharpInvokeOrInvokeMemberBinder";
        private const string ArgumentInfo = "ArgumentInfo";
        private const string IsOut = "IsOut";
        private const string IsByRef = "IsByRef";
        /// <summary>
        /// Found on the first successful call and then reused for every binder, on the assumption
        /// that all binders expose the same types.
        /// </summary>
        private static PropertyInfo _argumentInfo;
        private static PropertyInfo _isOut;
        private static PropertyInfo _isByRef;
        public static ParameterModifier[] GetParameterModifiers(InvokeMemberBinder binder)
        {
            if (binder == null)
                throw new ArgumentNullException("binder");
            // `ArgumentCount` excludes the call target, but the binder's `ArgumentInfo` list
            // includes it as element 0. That is why the loop below starts at 1 and writes slot `i
            // - 1`.
            int count = binder.CallInfo.ArgumentCount;
            // A null result here is replaced by the caller's all-by-ref fallback.
            if (count == 0)
                return null;
            ParameterModifier parameterModifier = new ParameterModifier(count);
            if (!_valid)
            {
                for (int i = 0; i < count; i++)
                    parameterModifier[i] = true;
                return new ParameterModifier[] { parameterModifier };
            }
            try
            {
                // A missing interface or property yields null from `FirstOrDefault`, and the
                // resulting exception is caught below.
                PropertyInfo argumentInfo = _argumentInfo ?? (_argumentInfo
                    = binder.GetType().GetInterfaces().Where(
                        i => i.Name.Equals(BinderInterface)).FirstOrDefault().GetProperties().
                            Where(p => p.Name.Equals(ArgumentInfo)).FirstOrDefault());
                var memberInfos = (argumentInfo.GetValue(binder) as IEnumerable<object>).ToList();
                // Element 0 (the target's info) is used only to find the property type. For
                // `obj.M(ref x, y)`, entry 1 has `IsByRef` true and entry 2 is false, giving
                // modifiers `[true, false]`.
                PropertyInfo isOut = _isOut ?? (_isOut = memberInfos[0].GetType().GetProperties(
                    BindingFlags.Instance | BindingFlags.NonPublic).Where(p => p.Name.Equals(IsOut)).FirstOrDefault());
                PropertyInfo isByRef = _isByRef ?? (_isByRef = memberInfos[0].GetType().GetProperties(
                    BindingFlags.Instance | BindingFlags.NonPublic).Where(p => p.Name.Equals(IsByRef)).FirstOrDefault());
                for (int i = 1; i < memberInfos.Count; i++)
                    parameterModifier[i - 1] = ((bool)isOut.GetValue(memberInfos[i]) || (bool)isByRef.GetValue(memberInfos[i]));
            }
            catch
            {
                // Any reflection failure falls back to treating every argument as by-ref and turns
                // off further attempts.
                for (int i = 0; i < count; i++)
                    parameterModifier[i] = true;
                _valid = false;
            }
            return new ParameterModifier[] { parameterModifier };
        }
    }

    /// <summary>
    /// Dynamic facade over one COM object held in `_object`. Dispose releases that object; no
    /// member checks `_disposed` before use.
    /// </summary>
    public sealed class PvxDynamic : DynamicObject, OITest.Interfaces.IPvxDynamic, IDisposable
    {
        /// <summary>
        /// `IgnoreCase` lets a member name written in any case match the COM member.
        /// </summary>
        private const BindingFlags MethodBindingFlags = BindingFlags.InvokeMethod | BindingFlags.IgnoreCase;
        private const BindingFlags GetPropertyBindingFlags = BindingFlags.IgnoreCase | BindingFlags.GetProperty;
        private const BindingFlags SetPropertyBindingFlags = BindingFlags.IgnoreCase | BindingFlags.SetProperty;
        private object _object;
        private bool _disposed;

        /// <summary>
        /// Runs only on the first call with `disposing` true. `FinalReleaseComObject` drops the
        /// runtime wrapper's reference count to zero, and `_object` is nulled whether or not that
        /// succeeds. `_disposed` is set even when `_object` was already null.
        /// </summary>
        private void Dispose(bool disposing)
        {
            if (this._disposed)
                return;
            if (!disposing)
                return;
            try
            {
                if (this._object == null)
                    return;
                try
                {
                    Marshal.FinalReleaseComObject(this._object);
                }
                catch
                {
                    this._object = null;
                }
                finally
                {
                    this._object = null;
                }
            }
            finally
            {
                this._disposed = true;
            }
        }
        /// <summary>
        /// Marks every parameter by-ref, so `InvokeMember` copies values the callee changed back
        /// into the argument array.
        /// </summary>
        private static ParameterModifier GetParameterModifiers(int parameterCount)
        {
            ParameterModifier parameterModifier = new ParameterModifier(parameterCount);
            for (int i = 0; i < parameterCount; ++i)
                parameterModifier[i] = true;
            return parameterModifier;
        }
        /// <summary>
        /// Wraps COM results so callers can keep using dynamic syntax. Null and non-COM values pass
        /// through unchanged.
        /// </summary>
        private static object WrapValue(object value)
        {
            if (value == null)
                return null;
            else if (!Marshal.IsComObject(value))
                return value;
            else
                return new PvxDynamic(value);
        }
        private static object UnwrapValue(object value)
        {
            IPvxDynamic dynamic = value as IPvxDynamic;
            if (dynamic == null)
                return value;
            else
                return dynamic.GetObject();
        }
        /// <summary>
        /// Replaces wrapper entries in place, so the caller's array ends up holding raw objects,
        /// along with any by-ref results written by the later call.
        /// </summary>
        private static void UnwrapArray(object[] array)
        {
            for (int i = 0; i < array.Length; ++i)
            {
                IPvxDynamic dynamic = array[i] as IPvxDynamic;
                if (dynamic != null)
                    array[i] = dynamic.GetObject();
            }
        }
        
        public PvxDynamic(Type type)
        {
            try
            {
                // Any creation failure is wrapped in `PvxDynamicException`, with this class's name
                // as the member name.
                _object = Activator.CreateInstance(type);
            }
            catch (Exception e)
            {
                throw new PvxDynamicException(GetType().Name, false, e);
            }
        }

        /// <summary>
        /// With `throwOnError` true, an unknown ProgID throws from the type lookup itself, before
        /// the wrapped constructor runs, so it is not converted to `PvxDynamicException`.
        /// </summary>
        public PvxDynamic(string programmaticId)
            : this(Type.GetTypeFromProgID(programmaticId, true))
        {
        }

        public PvxDynamic(Guid classId)
            : this(Type.GetTypeFromCLSID(classId, true))
        {
        }

        /// <summary>
        /// Accepts a raw COM object or another `IPvxDynamic`. In the second case the new wrapper
        /// holds the same inner object as the source.
        /// </summary>
        public PvxDynamic(object obj)
        {
            object objValue = UnwrapValue(obj);
            if (objValue == null || !Marshal.IsComObject(objValue))
                throw new PvxDynamicException("Invalid COM object!", GetType().Name, false, null);
            this._object = objValue;
        }

        private const string StringParam = "S";
        private const string NumberParam = "N";
        private const char Sep = 'Š';
        /// <summary>
        /// Reads the COM object's `s_Type` string through dynamic access and splits it on commas.
        /// Entries equal to `S` or `N`, and any containing parentheses, are dropped. A trailing `$`
        /// maps to an `s` prefix, `%` to `i`, and anything else gets `n`. Example:
        /// `"NAME$,QTY%,PRICE,S"` gives `sNAME`, `iQTY`, `nPRICE`. The set merges duplicates, and
        /// any failure yields an empty list.
        /// </summary>
        public override IEnumerable<string> GetDynamicMemberNames()
        {
            HashSet<string> c = new HashSet<string>();
            try
            {
                string[] parameters = ((string)((dynamic)this).s_Type).Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries);
                var d = parameters.Where(s => !s.Equals(StringParam) && !s.Equals(NumberParam) && !s.Contains("(") && !s.Contains(")"));
                foreach (string parameter in d)
                {
                    if (parameter.EndsWith("$"))
                        c.Add("s" + parameter.Substring(0, parameter.Length - 1));
                    else if (parameter.EndsWith("%"))
                        c.Add("i" + parameter.Substring(0, parameter.Length - 1));
                    else
                        c.Add("n" + parameter);
                }
            }
            catch (Exception)
            {
                c.Clear();
            }
            return c;
        }

        public override bool TryInvokeMember(InvokeMemberBinder binder, object[] args, out object result)
        {
            try
            {
                // Calls without arguments skip the modifier work and pass null arguments.
                if (args == null || args.Length == 0)
                {
                    result = WrapValue(_object.GetType().InvokeMember(binder.Name, MethodBindingFlags, null,
                        _object, null));
                    return true;
                }
                // The binder-derived modifiers are null only when the argument count is 0;
                // otherwise the fallback marks every argument by-ref.
                var parameterModifiers = PvxDynamicBinder.GetParameterModifiers(binder) ?? new[] { GetParameterModifiers(args.Length) };
                UnwrapArray(args);
                // `InvokeMember` writes by-ref results back into `args`.
                result = WrapValue(_object.GetType().InvokeMember(binder.Name, MethodBindingFlags, null,
                    _object, args, parameterModifiers, null, null));
                return true;
            }
            catch (Exception e)
            {
                // Wrapping gives the innermost error text as the message, which for a reflection
                // call is usually the COM error, not the reflection wrapper's.
                throw new PvxDynamicException(binder.Name, false, e);
            }
        }

        /// <summary>
        /// Property access is not wrapped in `PvxDynamicException`, so indexer exceptions reach the
        /// caller as thrown.
        /// </summary>
        public override bool TryGetMember(GetMemberBinder binder, out object result)
        {
            result = this[binder.Name];
            return true;
        }

        public override bool TrySetMember(SetMemberBinder binder, object value)
        {
            this[binder.Name] = value;
            return true;
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        public object GetObject()
        {
            return _object;
        }

        /// <summary>
        /// Every argument is treated as by-ref, so after the call `parameters` holds any values the
        /// COM method wrote back. Wrapper entries in it are replaced by raw objects first.
        /// </summary>
        public object InvokeMethodByRef(string methodName, object[] parameters)
        {
            try
            {
                if (parameters == null || parameters.Length == 0)
                {
                    return WrapValue(_object.GetType().InvokeMember(methodName, MethodBindingFlags, null,
                        _object, null));
                }
                var parameterModifiers = new[] { GetParameterModifiers(parameters.Length) };
                UnwrapArray(parameters);
                return WrapValue(_object.GetType().InvokeMember(methodName, MethodBindingFlags, null,
                    _object, parameters, parameterModifiers, null, null));

            }
            catch (Exception e)
            {
                throw new PvxDynamicException(methodName, false, e);
            }
        }

        /// <summary>
        /// The setter unwraps the value and the getter wraps COM results, matching method calls.
        /// </summary>
        public object this[string propertyName]
        {
            get
            {
                return WrapValue(_object.GetType().InvokeMember(propertyName, GetPropertyBindingFlags, null,
                    _object, null));
            }
            set
            {
                _object.GetType().InvokeMember(propertyName, SetPropertyBindingFlags, null,
                    _object, new[] { UnwrapValue(value) });
            }
        }

        /// <summary>
        /// Indexed property access for members that take extra arguments.
        /// </summary>
        public object this[string propertyName, object[] args]
        {
            get
            {
                return WrapValue(_object.GetType().InvokeMember(propertyName, GetPropertyBindingFlags, null,
                    _object, args));
            }
            set
            {
                object valueObj = UnwrapValue(value);
                // The value is appended as the last argument, the order a property put with
                // arguments expects. For example, `{2}` with value `"x"` becomes `{2, "x"}`.
                // `Array.Resize` makes a new array, so the caller's array is left unchanged.
                Array.Resize(ref args, args.Length + 1);
                args[args.Length - 1] = valueObj;
                _object.GetType().InvokeMember(propertyName, SetPropertyBindingFlags, null,
                    _object, args);
            }
        }
    }
}
