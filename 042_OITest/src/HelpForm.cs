using System.Windows.Forms;

namespace OITest
{
    /// <summary>
    /// Explains how to run the object interface test.
    /// </summary>
    public class HelpForm : Form
    {
        public HelpForm()
        {
            Label lbl = new Label
            {
                Dock = DockStyle.Fill,
                Padding = new Padding(10),
                Text = "Run this utility from the Sage 100 home directory (...\\MAS90\\Home).\r\n\r\n" +
                       "Enter a company code of up to three characters and press Test. The test opens a session, " +
                       "logs on (asking for a user name and password when needed), sets the company and the G/L " +
                       "module and reads the main table and key columns of the G/L account business object.\r\n\r\n" +
                       "If setting the company fails, enable external access in Company Maintenance."
            };
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
            Controls.Add(lbl);
            Controls.Add(ok);
            AcceptButton = ok;
            Text = "Object Interface Test Help";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = MaximizeBox = false;
            ClientSize = new System.Drawing.Size(420, 220);
        }
    }
}
