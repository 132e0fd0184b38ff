// Stands in for the animated-GIF ActiveX control (prjBelraTorGIF.BelraTorGIF) that AxBelraTorGIF hosts: it
// shows the frames of a GIF file from FrameStart to FrameEnd, one every Speed milliseconds, starting again
// at the end while LoopAnimation is set, and stands still while PauseAnimation is set.
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace AxprjBelraTorGIF
{
    [Guid("409f8691-04de-44ee-94c4-9a918385ae96")]
    public class BelraTorGIFControl : Control, prjBelraTorGIF._BelraTorGIF
    {
        private readonly Timer timer = new Timer { Interval = 100 };
        private Image image;
        private int frameCount;
        private int currentFrame;
        private bool pauseAnimation;
        private string filename = "";

        public BelraTorGIFControl()
        {
            DoubleBuffered = true;
            timer.Tick += (s, e) => NextFrame();
        }

        /// <summary>The GIF file shown; a missing file raises FileNotFoundException and keeps the one shown.</summary>
        public string Filename
        {
            get => filename;
            set
            {
                Image loaded = Image.FromFile(value);
                image?.Dispose();
                image = loaded;
                filename = value;
                frameCount = image.FrameDimensionsList.Length == 0 ? 1 : image.GetFrameCount(FrameDimension.Time);
                CurrentFrame = Math.Min(FrameStart, frameCount - 1);
                timer.Enabled = !pauseAnimation && frameCount > 1;
            }
        }

        public int FrameStart { get; set; }

        /// <summary>The last frame shown; 0 shows up to the file's last frame.</summary>
        public int FrameEnd { get; set; }

        /// <summary>Milliseconds each frame stays.</summary>
        public int Speed
        {
            get => timer.Interval;
            set => timer.Interval = Math.Max(1, value);
        }

        public bool LoopAnimation { get; set; } = true;

        public bool PauseAnimation
        {
            get => pauseAnimation;
            set
            {
                pauseAnimation = value;
                timer.Enabled = !value && frameCount > 1;
            }
        }

        public int CurrentFrame
        {
            get => currentFrame;
            set
            {
                currentFrame = value;
                if (frameCount > 1) image.SelectActiveFrame(FrameDimension.Time, value);
                Invalidate();
            }
        }

        public void ShowAbout() => MessageBox.Show("Animated GIF control", "About");

        private void NextFrame()
        {
            int last = FrameEnd > 0 ? Math.Min(FrameEnd, frameCount - 1) : frameCount - 1;
            if (currentFrame < last)
                CurrentFrame = currentFrame + 1;
            else if (LoopAnimation)
                CurrentFrame = Math.Min(FrameStart, last);
            else
                timer.Stop();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (image != null) e.Graphics.DrawImage(image, ClientRectangle);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                timer.Dispose();
                image?.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
