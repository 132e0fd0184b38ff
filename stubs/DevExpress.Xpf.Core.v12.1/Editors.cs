// Stands in for DevExpress WPF 12.1 editors (DevExpress.Xpf.Editors in DevExpress.Xpf.Core.v12.1):
// each editor is the matching WPF control under the editor's name, with the members callers use.
using System;
using System.Globalization;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Markup;

[assembly: XmlnsDefinition("http://schemas.devexpress.com/winfx/2008/xaml/editors", "DevExpress.Xpf.Editors")]
[assembly: XmlnsDefinition("http://schemas.devexpress.com/winfx/2008/xaml/core", "DevExpress.Xpf.Core")]

namespace DevExpress.Xpf.Editors
{
    public enum EditMode { Standalone, InplaceInactive, InplaceActive }

    public class TextEdit : TextBox
    {
        public EditMode EditMode { get; set; } = EditMode.Standalone;

        /// <summary>True when the editor keeps the key for itself instead of passing it on.</summary>
        protected virtual bool NeedsKey(Key key, ModifierKeys modifiers)
        {
            return false;
        }
    }

    /// <summary>Numeric text box: EditValue follows the text, never below MinValue.</summary>
    public class SpinEdit : TextEdit
    {
        public static readonly DependencyProperty EditValueProperty = DependencyProperty.Register("EditValue", typeof(object), typeof(SpinEdit),
            new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                (d, e) => ((SpinEdit)d).Text = Convert.ToString(e.NewValue, CultureInfo.CurrentCulture)));

        public object EditValue { get { return GetValue(EditValueProperty); } set { SetValue(EditValueProperty, value); } }
        public decimal MinValue { get; set; } = decimal.MinValue;
        public bool IsFloatValue { get; set; } = true;

        protected override void OnTextChanged(TextChangedEventArgs e)
        {
            base.OnTextChanged(e);
            decimal value;
            if (!decimal.TryParse(Text, NumberStyles.Number, CultureInfo.CurrentCulture, out value))
                return;
            value = Math.Max(value, MinValue);
            object newValue = IsFloatValue ? (object)value : (int)Math.Truncate(value);
            if (!Equals(Convert.ToString(newValue, CultureInfo.CurrentCulture), Convert.ToString(EditValue, CultureInfo.CurrentCulture)))
                EditValue = newValue;
        }
    }

    public class ComboBoxEdit : ComboBox
    {
        public bool IsTextEditable { get { return IsEditable; } set { IsEditable = value; } }
        public string DisplayMember { get { return DisplayMemberPath; } set { DisplayMemberPath = value; } }
        public string ValueMember { get { return SelectedValuePath; } set { SelectedValuePath = value; } }
        /// <summary>The selected entry of the list, as the callers read it.</summary>
        public object SelectedItemValue { get { return SelectedItem; } }
    }

    public class CheckEdit : CheckBox { }

    public class DateEdit : DatePicker
    {
        public DateTime DateTime { get { return SelectedDate ?? DateTime.MinValue; } set { SelectedDate = value; } }
        public bool ShowToday { get { return IsTodayHighlighted; } set { IsTodayHighlighted = value; } }
    }

    /// <summary>Password field whose Text is the password.</summary>
    public class PasswordBoxEdit : ContentControl
    {
        private readonly PasswordBox box = new PasswordBox();
        public PasswordBoxEdit() { Content = box; }
        public string Text { get { return box.Password; } set { box.Password = value ?? string.Empty; } }
    }

    public class ProgressBarEdit : ProgressBar { }
}
