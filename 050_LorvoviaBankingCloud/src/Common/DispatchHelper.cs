using System;
using System.Dynamic;
using System.Reflection;
using System.Runtime.InteropServices;

namespace Lorvovia.BankingCloud.Common
{
    /// <summary>
    /// Reads the members of a script object late-bound through its dispatch interface; nested
    /// objects come back wrapped the same way, and disposing releases the script object.
    /// </summary>
    internal class DispatchHelper : DynamicObject, IDisposable
    {
        private object _target;

        private DispatchHelper(object target)
        {
            _target = target;
        }

        public static dynamic GetDispatch(object target)
        {
            return target == null ? null : new DispatchHelper(target);
        }

        public override bool TryGetMember(GetMemberBinder binder, out object result)
        {
            var value = _target.GetType().InvokeMember(binder.Name, BindingFlags.GetProperty, null, _target, null);
            result = value == null || value is string || value.GetType().IsPrimitive ? value : GetDispatch(value);
            return true;
        }

        public void Dispose()
        {
            if (_target != null && Marshal.IsComObject(_target))
            {
                Marshal.ReleaseComObject(_target);
            }
            _target = null;
        }
    }
}
