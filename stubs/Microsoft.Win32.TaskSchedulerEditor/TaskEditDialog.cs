// Stands in for the task editor dialog of the TaskSchedulerEditor library: shows a task's
// definition as XML and, when accepted, registers the edited definition again.
using System.Windows.Forms;

namespace Microsoft.Win32.TaskScheduler
{
    public class TaskEditDialog : Form
    {
        private readonly TextBox _xml = new TextBox { Multiline = true, Dock = DockStyle.Fill, ScrollBars = ScrollBars.Both, WordWrap = false };
        private Task _task;

        public TaskEditDialog()
        {
            var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, Height = 34 };
            var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            var ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
            buttons.Controls.AddRange(new Control[] { cancel, ok });
            Controls.Add(_xml);
            Controls.Add(buttons);
            AcceptButton = ok;
            CancelButton = cancel;
            Width = 640;
            Height = 480;
            StartPosition = FormStartPosition.CenterParent;
        }

        public bool Editable { get; set; }

        public bool RegisterTaskOnAccept { get; set; }

        public void Initialize(Task task)
        {
            _task = task;
            Text = task.Name;
            _xml.Text = task.Definition.XmlText;
        }

        protected override void OnShown(System.EventArgs e)
        {
            _xml.ReadOnly = !Editable;
            base.OnShown(e);
        }

        protected override void OnFormClosed(FormClosedEventArgs e)
        {
            if (DialogResult == DialogResult.OK && Editable && RegisterTaskOnAccept && _task != null)
            {
                TaskDefinition definition = _task.TaskService.NewTask();
                definition.XmlText = _xml.Text;
                _task.Folder.RegisterTaskDefinition(_task.Name, definition);
            }
            base.OnFormClosed(e);
        }
    }
}
