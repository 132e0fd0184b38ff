/*
 * Holds one shared splash window. Show and close do nothing while none is assigned, and closing
 * also disposes the window when it implements IDisposable.
 */
using System;
using System.Windows;

namespace PelvaNia.AT_AU.Console
{
    public static class Splasher
    {
        public static Window Splash { get; set; }

        public static void ShowSplash()
        {
            Splash?.Show();
        }

        public static void CloseSplash()
        {
            if (Splash == null)
            {
                return;
            }

            Splash.Close();
            (Splash as IDisposable)?.Dispose();
        }
    }
}
