/*
 * Event arguments carrying one or two typed values. The two-value form inherits Value from the
 * one-value form and adds Value2, and both are set only in constructors.
 */
using System;

namespace PelvaNia.AT_AU.Util
{
    public class EventArgs<T> : System.EventArgs
    {
        private T m_value;
        public EventArgs(T value)
        {
            m_value = value;
        }

        public T Value { get { return m_value; } }
    }
    
    public class EventArgs<T,U> : EventArgs<T>
    {
        private U m_value2;
        public EventArgs(T value, U value2) : base (value)
        {
            m_value2 = value2;
        }

        public U Value2 { get { return m_value2; } }
    }
}
