using System;
using System.Linq;
using System.Linq.Expressions;
using System.Reflection;

internal partial class ClrEvent
{
    /// <summary>Subscribes a handler of the event's own delegate type that calls E.</summary>
    public
    int
    Enable(
        object sender
    )
    {
        if (m_Delegate != null)
            return 0;
        try
        {
            MethodInfo method = m_Event.GetAddMethod();
            if (!method.IsStatic && sender == null)
                return unchecked((int)0x80004003);
            ParameterExpression[] parameters = m_Event.EventHandlerType.GetMethod("Invoke").GetParameters()
                .Select(p => Expression.Parameter(p.ParameterType, p.Name)).ToArray();
            Delegate handler = Expression.Lambda(m_Event.EventHandlerType,
                Expression.Call(Expression.Constant(this), typeof(ClrEvent).GetMethod("E",
                    BindingFlags.Instance | BindingFlags.NonPublic)), parameters).Compile();
            method.Invoke(method.IsStatic ? null : sender, new object[] { handler });
            m_Delegate = handler;
        }
        catch (Exception e)
        {
            return HostBridge.ClrSetExceptionMessage(e);
        }
        finally
        {
            GC.KeepAlive(this);
        }
        return 0;
    }

    /// <summary>Calls the host's callback with its object value, the event name and the two values.</summary>
    private unsafe void
    Handler(
        int wParam,
        int lParam
    )
    {
        if (m_Callback == null || m_Event == null)
            return;
        fixed (char* name = m_Event.Name)
            ((delegate* unmanaged[Stdcall]<int, char*, int, int, void>)m_Callback)(m_Object, name, wParam, lParam);
    }
}
