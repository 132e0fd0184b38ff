using System.Windows.Forms;

namespace OITest
{
    /// <summary>
    /// Asks for the user name and password the session logs on with.
    /// </summary>
    public class LogonForm : Form
    {
        private readonly TextBox txtUser = new TextBox { Left = 100, Top = 12, Width = 180 };
        private readonly TextBox txtPassword = new TextBox { Left = 100, Top = 42, Width = 180, UseSystemPasswordChar = true };

        public LogonForm()
        {
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Left = 124, Top = 78 };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Left = 205, Top = 78 };
            Controls.AddRange(new Control[]
            {
                new Label { Text = "User Name", Left = 12, Top = 15, Width = 85 }, txtUser,
                new Label { Text = "Password", Left = 12, Top = 45, Width = 85 }, txtPassword, ok, cancel
            });
            AcceptButton = ok;
            CancelButton = cancel;
            Text = "Logon";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = MaximizeBox = false;
            ClientSize = new System.Drawing.Size(292, 112);
        }

        public string UserName { get { return txtUser.Text; } }

        public string Password { get { return txtPassword.Text; } }
    }
}
