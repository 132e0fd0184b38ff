/*
 * Shows a splash image on a background thread and lets the caller update its status text and close
 * it. Splash is the caller-facing wrapper: it hands its image and itself to the static
 * SplashScreen, which holds one shared form created on the thread that Start launches. Status
 * updates and closing go through SplashScreen and do nothing while no form exists, so Start must
 * run first.
 */
using System.Threading;
using System.Drawing;
using System.Windows.Forms;

namespace Evdavia.NET.WinUI
{
    public class Splash
    {
        private SplashScreenForm sf;
        public Image imgSplash;
        private Color _StatusColor;

        public Splash(Image SplashImage)
        {
            imgSplash = SplashImage;
            sf = new SplashScreenForm();
            sf.Parent = this;
        }

        public void Start()
        {
            SplashScreen.Parent = this;
            SplashScreen.SplashImage(imgSplash);
            Thread _thread = new Thread(new ThreadStart(SplashScreen.ShowSplashScreen));
            // A background thread does not keep the process alive if the splash is never closed.
            _thread.IsBackground = true;
            _thread.Start();
            // Waits a second so the thread can create the form; status sent before that is dropped
            // by the null check in SplashScreen.
            Thread.Sleep(1000);
        }

        public void SetStatus(string Status)
        {
            // Update the display.
            SplashScreen.UdpateStatusText(Status);
        }

        public void Close()
        {
            // Closes both the shared form and the separate form this instance built in its
            // constructor.
            SplashScreen.CloseSplashScreen();
            sf.Close();
            sf = null;
        }

        public Color StatusColor
        {
            get
            {
                return _StatusColor;
            }
            set
            {
                _StatusColor = value;
            }
        }
    }


    static class SplashScreen
    {
        // Instance of the splash screen.
        static SplashScreenForm sf = null;
        static Image imgSplash = null;
        public static Splash Parent;

        // Set the splash image.
        public static void SplashImage(Image Img)
        {
            imgSplash = Img;
        }

        // Launch the splash screen.
        public static void ShowSplashScreen()
        {
            // Repeated calls do nothing until CloseSplashScreen resets the form to null.
            if (sf == null)
            {
                sf = new SplashScreenForm();
                sf.Parent = Parent;
                sf.ShowSplashScreen();
            }
        }

        // Close the splash screen.
        public static void CloseSplashScreen()
        {
            if (sf != null)
            {
                sf.CloseSplashScreen();
                sf = null;
            }
        }

        // Update the status in the splash screen.
        public static void UdpateStatusText(string Text)
        {
            if (sf != null)
            {
                sf.UdpateStatusText(Text);
            }
        }

        // Update the status in the splash screen.
        public static void UdpateStatusTextWithStatus(string Text, TypeOfMessage tom)
        {
            if (sf != null)
            {
                sf.UdpateStatusTextWithStatus(Text, tom);
            }
        }
    }

    enum TypeOfMessage
    {
        Success,Warning,Error
    }
}
