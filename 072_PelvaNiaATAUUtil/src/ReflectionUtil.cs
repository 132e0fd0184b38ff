/*
 * Names the calling method as Module.Type.Method: a call from IsFIPSEnabled yields the module file
 * name, then FIPSSetting.IsFIPSEnabled.
 */
using System.Diagnostics;

namespace PelvaNia.AT_AU.Util
{
    public class ReflectionUtil
    {
        public static string get_current_method_name()
        {
            var stack_trace = new StackTrace(true);
            // Frame 0 is this method, so frame 1 is its caller.
            var method_details = stack_trace.GetFrame(1).GetMethod();
            var current_method_name = string.Format("{0}.{1}.{2}",
                                       method_details.Module.Name,
                                       method_details.ReflectedType.Name,
                                       method_details.Name);
            return current_method_name;
        }
    }
}
