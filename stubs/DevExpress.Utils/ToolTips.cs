// Stand-in for DevExpress.Utils (DevExpress WinForms): super tooltips and the tooltip
// controller. A super tooltip is shown as its plain title and text.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace DevExpress.Utils
{
    public enum ToolTipAnchor { Default, Cursor, Object }

    public enum Locations { Default, Top, Bottom, Left, Right }

    public abstract class BaseToolTipItem
    {
        public AppearanceObject Appearance { get; } = new AppearanceObject();
    }

    public class ToolTipItem : BaseToolTipItem
    {
        public string Text { get; set; }
        public Image Image { get; set; }
        public int LeftIndent { get; set; }
    }

    public class ToolTipTitleItem : ToolTipItem
    {
    }

    public class ToolTipSeparatorItem : BaseToolTipItem
    {
    }

    public class ToolTipItemCollection : List<BaseToolTipItem>
    {
    }

    public class SuperToolTipSetupArgs
    {
        public ToolTipTitleItem Title { get; } = new ToolTipTitleItem();
        public ToolTipItem Contents { get; } = new ToolTipItem();
        public SuperToolTipSetupArgs() { }

        /// <summary>Args that start from a tooltip's present title and text.</summary>
        public SuperToolTipSetupArgs(SuperToolTip tip)
        {
            var items = tip.Items.OfType<ToolTipItem>().ToList();
            Title.Text = items.OfType<ToolTipTitleItem>().FirstOrDefault()?.Text;
            Contents.Text = items.FirstOrDefault(i => !(i is ToolTipTitleItem))?.Text;
        }

        public ToolTipTitleItem Footer { get; } = new ToolTipTitleItem();
        public bool ShowFooterSeparator { get; set; }
    }

    public class SuperToolTip
    {
        public ToolTipItemCollection Items { get; } = new ToolTipItemCollection();

        public DefaultBoolean AllowHtmlText { get; set; }

        public int MaxWidth { get; set; }

        public void Setup(SuperToolTipSetupArgs args)
        {
            Items.Clear();
            if (!string.IsNullOrEmpty(args.Title.Text)) Items.Add(args.Title);
            if (!string.IsNullOrEmpty(args.Contents.Text)) Items.Add(args.Contents);
            if (!string.IsNullOrEmpty(args.Footer.Text))
            {
                if (args.ShowFooterSeparator) Items.Add(new ToolTipSeparatorItem());
                Items.Add(args.Footer);
            }
        }

        /// <summary>The plain text of the tooltip: its items' texts, one a line.</summary>
        public override string ToString() =>
            string.Join(Environment.NewLine, Items.OfType<ToolTipItem>().Select(i => i.Text).Where(t => !string.IsNullOrEmpty(t)));
    }

    public class ToolTipControllerShowEventArgs : EventArgs
    {
        public string ToolTip { get; set; }
        public string Title { get; set; }
        public SuperToolTip SuperTip { get; set; }
        public object SelectedObject { get; set; }
        public Control SelectedControl { get; set; }
        public ToolTipAnchor ToolTipAnchor { get; set; }
        public Locations ToolTipLocation { get; set; }
        public bool Show { get; set; } = true;
        public ToolTipType ToolTipType { get; set; }
    }

    public delegate void ToolTipControllerBeforeShowEventHandler(object sender, ToolTipControllerShowEventArgs e);

    public class HyperlinkClickEventArgs : EventArgs
    {
        public string Link { get; set; }
        public string Text { get; set; }
        public MouseEventArgs MouseArgs { get; set; }
    }

    public delegate void HyperlinkClickEventHandler(object sender, HyperlinkClickEventArgs e);

    /// <summary>Shows tooltips through a Windows Forms ToolTip; BeforeShow may fill a super tooltip first.</summary>
    public class ToolTipController : Component
    {
        private static ToolTipController _default;
        private readonly ToolTip _tip = new ToolTip();
        private readonly Dictionary<Control, DefaultBoolean> _allowHtml = new Dictionary<Control, DefaultBoolean>();

        public ToolTipController() { }

        public ToolTipController(IContainer container) { container?.Add(this); }

        public static ToolTipController DefaultController => _default ?? (_default = new ToolTipController());

        public bool AllowHtmlText { get; set; }
        public bool KeepWhileHovered { get; set; }
        public int InitialDelay { get => _tip.InitialDelay; set => _tip.InitialDelay = value; }
        public int AutoPopDelay { get => _tip.AutoPopDelay; set => _tip.AutoPopDelay = value; }
        public ToolTipType ToolTipType { get; set; }

        public event ToolTipControllerBeforeShowEventHandler BeforeShow;
        public event HyperlinkClickEventHandler HyperlinkClick;

        public void SetAllowHtmlText(Control control, DefaultBoolean value) => _allowHtml[control] = value;

        /// <summary>Shows a tooltip for a control at a point, after BeforeShow had its say.</summary>
        public void ShowHint(ToolTipControllerShowEventArgs args, Control control, Point location)
        {
            BeforeShow?.Invoke(this, args);
            if (!args.Show) return;
            var text = args.SuperTip?.ToString() ?? args.ToolTip;
            if (!string.IsNullOrEmpty(text) && control != null)
            {
                _allowHtml[control] = _allowHtml.TryGetValue(control, out var allow) ? allow : DefaultBoolean.Default;
                _tip.Show(text, control, location, 5000);
            }
        }

        /// <summary>Shows a tooltip at a screen point, over the form under it.</summary>
        public void ShowHint(ToolTipControllerShowEventArgs args, Point screenPoint)
        {
            var form = Form.ActiveForm;
            if (form != null) ShowHint(args, form, form.PointToClient(screenPoint));
        }

        public void HideHint()
        {
            foreach (Control control in _allowHtml.Keys.ToList())
                _tip.Hide(control);
        }

        /// <summary>Raises HyperlinkClick for a link shown in a tooltip.</summary>
        protected internal void OnHyperlinkClick(HyperlinkClickEventArgs e) => HyperlinkClick?.Invoke(this, e);
    }

    public enum ToolTipType { Default, Standard, SuperTip, Flyout }

    public class DefaultToolTipController : Component
    {
        public DefaultToolTipController() { }

        public DefaultToolTipController(IContainer container) { container?.Add(this); }

        public ToolTipController DefaultController => ToolTipController.DefaultController;

        public void SetAllowHtmlText(Control control, DefaultBoolean value) => DefaultController.SetAllowHtmlText(control, value);
    }
}
