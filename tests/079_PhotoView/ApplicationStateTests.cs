using System;
using System.Linq;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.Win32;
using PhotoView.Utility;
using Xunit;

namespace PhotoView.Tests
{
    public class ApplicationStateTests : IDisposable
    {
        private readonly string _key = "PhotoViewTest" + Guid.NewGuid().ToString("N");

        public void Dispose()
        {
            Registry.CurrentUser.DeleteSubKeyTree(@"Software\" + _key, false);
        }

        private static Form NewForm(Rectangle bounds)
        {
            var form = new Form { StartPosition = FormStartPosition.Manual };
            form.SetDesktopBounds(bounds.X, bounds.Y, bounds.Width, bounds.Height);
            return form;
        }

        [Fact]
        public void SaveThenLoad_RestoresBoundsAndState()
        {
            using (var saved = NewForm(new Rectangle(40, 50, 420, 310)))
            {
                new ApplicationState(@"\" + _key).Save(saved);
            }
            using (var key = Registry.CurrentUser.OpenSubKey(@"Software\" + _key))
            {
                Assert.Equal(new object[] { 40, 50, 420, 310, 0 }, new[] { "X", "Y", "Width", "Height", "State" }.Select(n => key.GetValue(n)));
            }

            var state = new ApplicationState(_key);
            using (var loaded = NewForm(new Rectangle(0, 0, 200, 150)))
            {
                state.Load(loaded);
                Assert.True(state.Valid);
                Assert.Equal(new Rectangle(40, 50, 420, 310), loaded.DesktopBounds);
                Assert.Equal(FormWindowState.Normal, loaded.WindowState);
            }
        }

        [Fact]
        public void Save_Maximized_KeepsTheNormalBounds()
        {
            using (var form = NewForm(new Rectangle(40, 50, 420, 310)))
            {
                form.WindowState = FormWindowState.Maximized;
                new ApplicationState(_key).Save(form);
            }
            using (var key = Registry.CurrentUser.OpenSubKey(@"Software\" + _key))
            {
                Assert.Equal(new object[] { 40, 50, 420, 310, 2 }, new[] { "X", "Y", "Width", "Height", "State" }.Select(n => key.GetValue(n)));
            }
        }

        [Fact]
        public void Load_NothingSaved_LeavesFormAsItIs()
        {
            var state = new ApplicationState(_key);
            using (var form = NewForm(new Rectangle(10, 20, 300, 200)))
            {
                state.Load(form);
                Assert.False(state.Valid);
                Assert.Equal(new Rectangle(10, 20, 300, 200), form.DesktopBounds);
            }
        }

        [Fact]
        public void Load_OffScreenBounds_SetsOnlyTheState()
        {
            using (var key = Registry.CurrentUser.CreateSubKey(@"Software\" + _key))
            {
                foreach (var name in new[] { "X", "Y" }) key.SetValue(name, 90000);
                key.SetValue("Width", 300);
                key.SetValue("Height", 200);
                key.SetValue("State", (int)FormWindowState.Maximized);
                key.SetValue("Valid", true);
            }
            using (var form = NewForm(new Rectangle(10, 20, 300, 200)))
            {
                new ApplicationState(_key).Load(form);
                Assert.Equal(FormWindowState.Maximized, form.WindowState);
                Assert.Equal(new Rectangle(10, 20, 300, 200), form.RestoreBounds);
            }
        }

        [Fact]
        public void EmptyKey_Throws()
        {
            Assert.Throws<ArgumentNullException>(() => new ApplicationState(" "));
        }
    }
}
