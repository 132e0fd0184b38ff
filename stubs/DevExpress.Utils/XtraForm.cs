// Stand-in for DevExpress.Utils (DevExpress WinForms): XtraForm, a plain Windows Forms form with
// an appearance and icon options.
using System.Drawing;
using System.Windows.Forms;
using DevExpress.LookAndFeel;
using DevExpress.Utils;

namespace DevExpress.XtraEditors
{
    public class FormIconOptions
    {
        private readonly Form _form;

        internal FormIconOptions(Form form) { _form = form; }

        public Icon Icon { get => _form.Icon; set => _form.Icon = value; }

        public Image Image { get; set; }
    }

    public class XtraForm : Form
    {
        public XtraForm()
        {
            Appearance = new AppearanceObject(this);
            IconOptions = new FormIconOptions(this);
        }

        public AppearanceObject Appearance { get; }

        public FormIconOptions IconOptions { get; }

        public UserLookAndFeel LookAndFeel => UserLookAndFeel.Default;
    }
}
