// Stands in for the Office shared library (office.dll): command bars, COM add-ins, language
// settings and the ribbon enums an add-in uses, kept as plain in-memory objects.
using System;
using System.Collections;
using System.Collections.Generic;

namespace Microsoft.Office.Core
{
    public class COMAddIn
    {
        public string Description { get; set; }
        public string ProgId { get; set; }
        public bool Connect { get; set; }
        public object Object { get; set; }
    }

    public class COMAddIns : IEnumerable
    {
        internal readonly List<COMAddIn> List = new List<COMAddIn>();
        public int Count => List.Count;
        public COMAddIn Item(object Index) => Index is string s ? List.Find(a => a.ProgId == s) : List[Convert.ToInt32(Index) - 1];
        public void Update() { }
        public IEnumerator GetEnumerator() => List.GetEnumerator();
    }

    public class LanguageSettings
    {
        public int get_LanguageID(MsoAppLanguageID Id) => System.Globalization.CultureInfo.CurrentUICulture.LCID;
        public int LanguageID(MsoAppLanguageID Id) => get_LanguageID(Id);
    }

    public enum MsoAppLanguageID { msoLanguageIDInstall = 1, msoLanguageIDUI = 2, msoLanguageIDHelp = 3, msoLanguageIDExeMode = 4, msoLanguageIDUIPrevious = 5 }
}

namespace Microsoft.Office.Core
{
    /// <summary>The application's command bars (menus and toolbars), the worksheet menu bar first.</summary>
    public class CommandBars : IEnumerable
    {
        private readonly List<CommandBar> _list;

        public CommandBars(object application = null)
        {
            Application = application;
            _list = new List<CommandBar>
            {
                new CommandBar("Worksheet Menu Bar", this), new CommandBar("Standard", this), new CommandBar("Formatting", this), new CommandBar("Cell", this)
            };
        }

        public object Application { get; }

        public int Count => _list.Count;

        /// <summary>1-based index or bar name.</summary>
        public CommandBar this[object Index]
        {
            get
            {
                if (Index is string s)
                    return _list.Find(b => string.Equals(b.Name, s, StringComparison.OrdinalIgnoreCase)) ?? throw new ArgumentException("Invalid procedure call or argument");
                return _list[Convert.ToInt32(Index) - 1];
            }
        }

        public CommandBar Add(object Name = null, object Position = null, object MenuBar = null, object Temporary = null)
        {
            var bar = new CommandBar(Convert.ToString(Name ?? "Custom " + (_list.Count + 1)), this);
            _list.Add(bar);
            return bar;
        }

        internal void Remove(CommandBar bar) => _list.Remove(bar);
        public IEnumerator GetEnumerator() => _list.GetEnumerator();
    }

    public class CommandBar
    {
        private readonly CommandBars _owner;
        public object Application => _owner?.Application;
        internal CommandBar(string name, CommandBars owner = null) { Name = name; _owner = owner; Controls = new CommandBarControls(this); }
        public string Name { get; set; }
        public string NameLocal { get => Name; set => Name = value; }
        public bool Visible { get; set; } = true;
        public bool Enabled { get; set; } = true;
        public MsoBarPosition Position { get; set; } = MsoBarPosition.msoBarTop;
        public CommandBarControls Controls { get; }
        public void Delete() => _owner?.Remove(this);
    }

    public class CommandBarControls : IEnumerable
    {
        internal readonly List<CommandBarControl> List = new List<CommandBarControl>();
        internal CommandBarControls(object parent) { Parent = parent; }
        public object Parent { get; }
        public int Count => List.Count;

        /// <summary>1-based index or caption.</summary>
        public CommandBarControl this[object Index]
        {
            get
            {
                if (Index is string s)
                    return List.Find(c => string.Equals(c.Caption?.Replace("&", ""), s.Replace("&", ""), StringComparison.OrdinalIgnoreCase)) ?? throw new ArgumentException("Invalid procedure call or argument");
                return List[Convert.ToInt32(Index) - 1];
            }
        }

        public CommandBarControl Add(object Type = null, object Id = null, object Parameter = null, object Before = null, object Temporary = null)
        {
            var type = Type == null ? MsoControlType.msoControlButton : (MsoControlType)Convert.ToInt32(Type);
            CommandBarControl c = type == MsoControlType.msoControlPopup ? new CommandBarPopup() : (CommandBarControl)new CommandBarButton();
            c.Owner = this;
            c.Parameter = Convert.ToString(Parameter);
            int at = Before == null ? List.Count : Math.Min(List.Count, Math.Max(0, Convert.ToInt32(Before) - 1));
            List.Insert(at, c);
            return c;
        }

        public IEnumerator GetEnumerator() => List.ToArray().GetEnumerator();
    }

    public class CommandBarControl
    {
        internal CommandBarControls Owner;
        public string Caption { get; set; } = "";
        public string Tag { get; set; } = "";
        public string TooltipText { get; set; } = "";
        public string Parameter { get; set; } = "";
        public string OnAction { get; set; } = "";
        public bool Visible { get; set; } = true;
        public bool Enabled { get; set; } = true;
        public bool BeginGroup { get; set; }
        public int HelpContextId { get; set; }
        public string HelpFile { get; set; }
        public virtual MsoControlType Type => MsoControlType.msoControlCustom;
        public virtual CommandBarControls Controls => null;
        public object Application => Owner?.Parent is CommandBar bar ? bar.Application : (Owner?.Parent as CommandBarControl)?.Application;
        public int Index => Owner == null ? 0 : Owner.List.IndexOf(this) + 1;
        public object Parent => Owner?.Parent;
        public void Delete(object Temporary = null) => Owner?.List.Remove(this);
        public virtual void Execute() { }
    }

    public delegate void _CommandBarButtonEvents_ClickEventHandler(CommandBarButton Ctrl, ref bool CancelDefault);

    public class CommandBarButton : CommandBarControl
    {
        public override MsoControlType Type => MsoControlType.msoControlButton;
        public MsoButtonStyle Style { get; set; } = MsoButtonStyle.msoButtonAutomatic;
        public int FaceId { get; set; }
        public event _CommandBarButtonEvents_ClickEventHandler Click;

        /// <summary>What a click on the button does: raises Click.</summary>
        public override void Execute()
        {
            bool cancel = false;
            Click?.Invoke(this, ref cancel);
        }
    }

    public class CommandBarPopup : CommandBarControl
    {
        private readonly CommandBarControls _controls;
        public CommandBarPopup() { _controls = new CommandBarControls(this); CommandBar = new CommandBar(""); }
        public override MsoControlType Type => MsoControlType.msoControlPopup;
        public override CommandBarControls Controls => _controls;
        public CommandBar CommandBar { get; }
    }
}
