/*
 * Event data for OnWrite handlers: a text value set once in the constructor and read-only outside
 * the class.
 */
using System;

namespace Sage.Lambda.Delegates
{
    public class OnWriteEventArgs : EventArgs
    {
        //
        // Constructor
        //
        public OnWriteEventArgs(string text)
        {
            this.Text = text;
        }

        //
        // Properties
        //
        public string Text { get; private set; }
    }
}
