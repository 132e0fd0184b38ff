using System;
using System.Collections.Generic;
using System.Windows.Forms;
using log4net;
using Sage.Erp100.Common.Interfaces;
using Sage.Erp100.Launcher.Command;
using Sage.Erp100.Launcher.Data;
using Sage.Erp100.Launcher.Data.Elements;
using Sage.Erp100.Launcher.Data.Interfaces;
using Xunit;

public class CommandHandlerTests
{
    /// <summary>
    /// A window in the interpreter's place: it keeps the messages posted to it.
    /// </summary>
    private sealed class InterpreterWindow : Form
    {
        public readonly List<Message> Received = new List<Message>();

        protected override void WndProc(ref Message m)
        {
            if (m.Msg == (int)CommandMessages.WmProvidex) Received.Add(m);
            base.WndProc(ref m);
        }
    }

    private sealed class Launcher : ILauncher
    {
        public IntPtr WindowHandle { get; set; }
        public ILog Logger => LogManager.GetLogger(typeof(CommandHandlerTests));
        public string Title { get; set; }
        public string HelpPath { get; set; }
        public string CustomerId { get; set; }
        public string CompanyCode => null;
        public bool ToolBarMode => false;
        public void ExitToolBarMode() { }
        public void SendApiToken(string token) { }
        public IWebConfig WebConfig => null;
        public IWebTaskManager WebManager => null;
        public IHomePage HomePage => null;
        public IUIState State => null;
    }

    [Fact]
    public void TaskClickPostsTheTaskToTheInterpreter()
    {
        using (var launcher = new Form())
        using (var interpreter = new InterpreterWindow())
        {
            CommandHandler.SetCommandLine(new[] { interpreter.Handle.ToString() });
            Assert.Equal(interpreter.Handle, CommandHandler.ExternalHandle);
            CommandHandler.Bind(new Launcher { WindowHandle = launcher.Handle }, null, new List<ILauncherElement>());

            var task = new LinkElement { ElementType = ElementType.Task, TaskCommand = "0000100001" };
            var heading = new LinkElement { ElementType = ElementType.Heading, TaskCommand = "1" };
            var notNumeric = new LinkElement { ElementType = ElementType.Task, TaskCommand = "AR" };
            Assert.False(CommandHandler.Execute(heading));
            Assert.False(CommandHandler.Execute(notNumeric));
            Assert.True(CommandHandler.Execute(task, ExecuteFlags.AlternateCompany));
            // A second click inside the double-click time is dropped.
            Assert.False(CommandHandler.Execute(task));
            Application.DoEvents();

            Assert.Contains(interpreter.Received, m => m.WParam.ToInt32() == CommandMessageParams.MyHandle && m.LParam == launcher.Handle);
            Assert.Contains(interpreter.Received, m => m.WParam.ToInt32() == CommandMessageParams.V4TaskAltCo && m.LParam.ToInt32() == 100001);
            Assert.Equal(2, interpreter.Received.Count);
        }
    }

    [Fact]
    public void AHandleThatNamesNoWindowIsDropped()
    {
        CommandHandler.SetCommandLine(new[] { "-nc", "12345" });
        Assert.Equal(IntPtr.Zero, CommandHandler.ExternalHandle);
        Assert.True(CommandHandler.NonSubscription);
    }
}
