// Stands in for DevExpress WPF 12.1 data grid (DevExpress.Xpf.Grid.v12.1): GridControl is the WPF
// DataGrid, GridColumn its text column (a CellTemplate gets RowData.Row as the row), TableView
// finds the column under the mouse and raises ShowFilterPopup when a header is right-clicked.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Data;
using System.Windows.Input;
using System.Windows.Markup;
using System.Windows.Media;
using DevExpress.Xpf.Editors;

[assembly: XmlnsDefinition("http://schemas.devexpress.com/winfx/2008/xaml/grid", "DevExpress.Xpf.Grid")]

namespace DevExpress.Xpf.Grid
{
    public class GridControl : DataGrid
    {
        private TableView view;

        public GridControl()
        {
            AutoGenerateColumns = false;
            AutoGeneratingColumn += (s, e) => e.Column = new GridColumn { FieldName = e.PropertyName };
            PreviewMouseRightButtonUp += OnHeaderRightClick;
        }

        public bool AutoPopulateColumns { get { return AutoGenerateColumns; } set { AutoGenerateColumns = value; } }

        public TableView View
        {
            get { return view; }
            set { view = value; if (view != null) view.Grid = this; }
        }

        public void RefreshData()
        {
            Items.Refresh();
        }

        private void OnHeaderRightClick(object sender, MouseButtonEventArgs e)
        {
            var header = TableView.FindAncestor<DataGridColumnHeader>(e.OriginalSource as DependencyObject);
            var column = header == null ? null : header.Column as GridColumn;
            if (column == null || ItemsSource == null)
                return;
            var items = new List<object> { new CustomComboBoxItem { DisplayValue = "(All)" },
                new CustomComboBoxItem { DisplayValue = "(Blanks)" }, new CustomComboBoxItem { DisplayValue = "(Non blanks)" } };
            foreach (object value in ItemsSource.Cast<object>().Select(row => column.GetValue(row)).Where(v => !IsBlank(v)).Distinct())
                items.Add(new CustomComboBoxItem { DisplayValue = value.ToString(), EditValue = value });
            var combo = new ComboBoxEdit { DisplayMember = "DisplayValue", ItemsSource = items };
            if (View != null)
                View.OnShowFilterPopup(new FilterPopupEventArgs(column, combo));
            var popup = new Popup { Child = combo, PlacementTarget = header, StaysOpen = false, IsOpen = true };
            combo.SelectionChanged += (s, a) =>
            {
                var item = combo.SelectedItem as CustomComboBoxItem;
                string text = item == null ? null : Convert.ToString(item.DisplayValue);
                if (item != null && text == "(All)")
                    Items.Filter = null;
                else if (item != null && (text == "(Blanks)" || text == "(Non blanks)"))
                    Items.Filter = row => IsBlank(column.GetValue(row)) == (text == "(Blanks)");
                else
                    Items.Filter = row => Equals(column.GetValue(row), item == null ? combo.SelectedItem : item.EditValue);
                popup.IsOpen = false;
            };
            e.Handled = true;
        }

        private static bool IsBlank(object value)
        {
            return value == null || value.ToString().Length == 0;
        }
    }

    public class GridColumn : DataGridTextColumn
    {
        private string fieldName;

        public string FieldName
        {
            get { return fieldName; }
            set
            {
                fieldName = value;
                Binding = new Binding(value);
                SortMemberPath = value;
                if (Header == null)
                    Header = value;
            }
        }

        public bool ReadOnly { get { return IsReadOnly; } set { IsReadOnly = value; } }

        public DataTemplate CellTemplate { get; set; }

        internal object GetValue(object row)
        {
            PropertyDescriptor p = row == null ? null : TypeDescriptor.GetProperties(row)[FieldName];
            return p == null ? null : p.GetValue(row);
        }

        protected override FrameworkElement GenerateElement(DataGridCell cell, object dataItem)
        {
            if (CellTemplate == null)
                return base.GenerateElement(cell, dataItem);
            return new ContentPresenter { ContentTemplate = CellTemplate, Content = new EditGridCellData { RowData = new RowData { Row = dataItem } } };
        }

        protected override FrameworkElement GenerateEditingElement(DataGridCell cell, object dataItem)
        {
            return CellTemplate == null ? base.GenerateEditingElement(cell, dataItem) : GenerateElement(cell, dataItem);
        }
    }

    /// <summary>What a cell template binds to: RowData.Row is the row's item.</summary>
    public class EditGridCellData
    {
        public RowData RowData { get; set; }
    }

    public class RowData
    {
        public object Row { get; set; }
    }

    public class CustomComboBoxItem
    {
        public object DisplayValue { get; set; }
        public object EditValue { get; set; }
        public override string ToString() { return Convert.ToString(DisplayValue); }
    }

    public class FilterPopupEventArgs : EventArgs
    {
        public FilterPopupEventArgs(GridColumn column, ComboBoxEdit comboBoxEdit) { Column = column; ComboBoxEdit = comboBoxEdit; }
        public GridColumn Column { get; }
        public ComboBoxEdit ComboBoxEdit { get; }
    }

    public delegate void FilterPopupEventHandler(object sender, FilterPopupEventArgs e);

    public class TableView : DependencyObject
    {
        internal GridControl Grid { get; set; }

        public bool ShowGroupPanel { get; set; }

        public event FilterPopupEventHandler ShowFilterPopup;

        internal void OnShowFilterPopup(FilterPopupEventArgs e)
        {
            if (ShowFilterPopup != null)
                ShowFilterPopup(this, e);
        }

        /// <summary>The column of the cell or header under the mouse, or null.</summary>
        public GridColumn GetColumnByMouseEventArgs(MouseEventArgs e)
        {
            var cell = FindAncestor<DataGridCell>(e.OriginalSource as DependencyObject);
            if (cell != null)
                return cell.Column as GridColumn;
            var header = FindAncestor<DataGridColumnHeader>(e.OriginalSource as DependencyObject);
            return header == null ? null : header.Column as GridColumn;
        }

        internal static T FindAncestor<T>(DependencyObject d) where T : DependencyObject
        {
            while (d != null && !(d is T))
                d = d is Visual ? VisualTreeHelper.GetParent(d) : LogicalTreeHelper.GetParent(d);
            return (T)d;
        }
    }
}
