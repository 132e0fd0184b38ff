/*
 * Implements an editable grid of rule rows, each a RowSetItem with an id, description, type and
 * rule text, held in the RowSetItems collection of the RowSetData found in gridData's DataContext.
 * The constructor wires the DataGrid's events. Cell and selection changes report the current row's
 * type and rule through RowSetRowSelectionChanged. Committed rule edits can be vetoed through
 * RowSetRowBeforeRuleEditEnd, and removing a row whose NewItem is false can be vetoed through
 * RowSetRowBeforeRuleDelete. Keyboard shortcuts and a context menu built on each right-click both
 * call the same cut, copy, paste, clear and insert helpers, which pick the field by the column's
 * display position, and the handlers' exceptions end in a message box.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using System.Windows.Media;

namespace Evdavia.NET.WPFUI.Metro
{
    public partial class RowSetGrid : UserControl
    {
        /// <summary>
        /// Set at the start of each cell edit to whether that edit is in the rule column. It is
        /// read when the edit ends and on every key release, and keeps its value until the next
        /// edit begins.
        /// </summary>
        private bool _editingrule;

        /// <summary>
        /// Receives the current row's type and rule text, or two empty strings when there is no
        /// RowSetItem to report.
        /// </summary>
        public delegate void RowSetRowSelectionChangedEventHandler(string type, string rule);
        /// <summary>
        /// A handler sets cancel to true to keep the rule cell in edit mode instead of committing
        /// the typed text.
        /// </summary>
        public delegate void RowSetRowBeforeRuleEditEndEventHandler(string rule, ref bool cancel);
        /// <summary>
        /// A handler sets cancel to stop the removal, and may fill cancelReason, which is then
        /// shown to the user.
        /// </summary>
        public delegate void RowSetRowBeforeRuleDeleteEventHandler(string rowsetRowId, ref bool cancel, ref string cancelReason);

        /// <summary>
        /// Reads the RowSetData from gridData's DataContext on each access. The cast throws if that
        /// DataContext holds another type, and the row helpers below need it set before they run.
        /// </summary>
        public RowSetData DataSource
        {
            get
            {
                return (RowSetData)gridData.DataContext;
            }
        }

        public event RowSetRowSelectionChangedEventHandler RowSetRowSelectionChanged;
        /// <summary>
        /// Because cancel is passed by ref, with several subscribers each one sees the value the
        /// previous one left, and the last write wins.
        /// </summary>
        public event RowSetRowBeforeRuleEditEndEventHandler RowSetRowBeforeRuleEditEnd;
        public event RowSetRowBeforeRuleDeleteEventHandler RowSetRowBeforeRuleDelete;

        public RowSetGrid()
        {
            InitializeComponent();

            // The DataGrid raises BeginningEdit before CellEditEnding for the same edit, so
            // _editingrule reflects the edit that is ending.
            dgRowSets.MouseRightButtonDown += DgRowSets_MouseRightButtonDown;
            dgRowSets.PreviewKeyDown += dgRowSets_PreviewKeyDown;
            dgRowSets.RowEditEnding += dgRowSets_RowEditEnding;
            dgRowSets.SelectedCellsChanged += DgRowSets_SelectedCellsChanged;
            dgRowSets.CurrentCellChanged += DgRowSets_CurrentCellChanged;
            dgRowSets.PreviewKeyUp += DgRowSets_PreviewKeyUp;
            dgRowSets.CellEditEnding += DgRowSets_CellEditEnding;
            dgRowSets.BeginningEdit += DgRowSets_BeginningEdit;
            dgRowSets.InitializingNewItem += DgRowSets_InitializingNewItem;

            // Loaded is used because row and cell containers exist only after the grid has been
            // laid out, and GetCell needs them.
            this.Loaded += MainWindow_Loaded;

            // Headers are localized once here, so a later change of language does not relabel
            // them.
            dgtcAccountRule.Header = LangResource.GetResValue("WPFUI_METRO_ROWSETGRID_ACCOUNTRULE", "rule");
            dgtcType.Header = LangResource.GetResValue("WPFUI_METRO_ROWSETGRID_TYPE", "type");
            dgtcDescription.Header = LangResource.GetResValue("ROWSETGRID_DESCRIPTION", "description");
        }

        /// <summary>
        /// Runs when the user starts a row in the grid's new-item row. An item built by the
        /// parameterless constructor starts with NewItem true and its own empty TypeList, which is
        /// replaced here by the shared list. Type defaults to the first entry's Value and stays ""
        /// when the list is empty.
        /// </summary>
        private void DgRowSets_InitializingNewItem(object sender, InitializingNewItemEventArgs e)
        {
            var tmpItem = (RowSetItem)e.NewItem;
            tmpItem.TypeList = this.DataSource.TypeList;
            if (tmpItem.TypeList.Count > 0)
            {
                tmpItem.Type = tmpItem.TypeList[0].Value;
            }
        }

        /// <summary>
        /// For example, starting an edit in the description column sets the flag false, so neither
        /// the veto event nor the live key reporting fires for that edit.
        /// </summary>
        private void DgRowSets_BeginningEdit(object sender, DataGridBeginningEditEventArgs e)
        {
            _editingrule = e.Column == dgtcAccountRule;
        }

        /// <summary>
        /// Only committed edits are offered for veto, so a cancelled edit passes straight through.
        /// The text comes from the editing TextBox, so the handler sees the new value before it is
        /// written to Rule, and "" is sent when the editor is not a TextBox.
        /// </summary>
        private void DgRowSets_CellEditEnding(object sender, DataGridCellEditEndingEventArgs e)
        {
            if (_editingrule && this.RowSetRowBeforeRuleEditEnd != null && e.EditAction == DataGridEditAction.Commit)
            {
                bool cancel = false;
                this.RowSetRowBeforeRuleEditEnd.Invoke((e.EditingElement as TextBox)?.Text ?? "", ref cancel);
                e.Cancel = cancel;
            }
        }

        /// <summary>
        /// While a rule edit is active, each key release inside the editing TextBox re-sends the
        /// selection event with the text as typed, so listeners can preview a rule before it is
        /// committed.
        /// </summary>
        private void DgRowSets_PreviewKeyUp(object sender, KeyEventArgs e)
        {
            if (_editingrule)
            {
                var srcElem = e.OriginalSource;
                if (srcElem is TextBox)
                {
                    var type = "";
                    // The GetType comparison is exact, so the new-item placeholder row and any
                    // subclass of RowSetItem report an empty type.
                    if(dgRowSets.CurrentItem.GetType() == typeof(RowSetItem))
                    {
                        type = ((RowSetItem)dgRowSets.CurrentItem).Type;
                    }
                    this.RowSetRowSelectionChanged?.Invoke(type, (srcElem as TextBox).Text);
                }
            }
        }

        /// <summary>
        /// Reports the current row whenever the current cell moves. A row that is not a RowSetItem,
        /// and having no current row at all, both report two empty strings so listeners can clear
        /// their view.
        /// </summary>
        private void DgRowSets_CurrentCellChanged(object sender, EventArgs e)
        {
            if (dgRowSets.CurrentItem != null)
            {
                if (dgRowSets.CurrentItem.GetType() == typeof(RowSetItem))
                {
                    RowSetItem rowSetItem = (RowSetItem)dgRowSets.CurrentItem;
                    RowSetRowSelectionChanged?.Invoke(rowSetItem.Type, rowSetItem.Rule);
                }
                else
                {
                    RowSetRowSelectionChanged?.Invoke("", "");
                }
            }
            else
            {
                RowSetRowSelectionChanged?.Invoke("", "");
            }
        }

        /// <summary>
        /// Does the same reporting as DgRowSets_CurrentCellChanged, but for changes of cell
        /// selection. Both events can fire for one click, so listeners may receive the same pair
        /// twice.
        /// </summary>
        private void DgRowSets_SelectedCellsChanged(object sender, SelectedCellsChangedEventArgs e)
        {
            if (RowSetRowSelectionChanged != null)
            {
                if (dgRowSets.CurrentItem != null)
                {
                    if (dgRowSets.CurrentItem.GetType() == typeof(RowSetItem))
                    {
                        RowSetItem rowSetItem = (RowSetItem)dgRowSets.CurrentItem;
                        RowSetRowSelectionChanged.Invoke(rowSetItem.Type, rowSetItem.Rule);
                    }
                    else
                    {
                        RowSetRowSelectionChanged.Invoke("", "");
                    }
                }
                else
                {
                    RowSetRowSelectionChanged.Invoke("", "");
                }
            }
            else
            {
                RowSetRowSelectionChanged?.Invoke("", "");
            }
        }

        /// <summary>
        /// Inserts a blank row directly above the row of the first selected cell, so the new item
        /// takes that row's index: with index 3 selected, the new item becomes index 3 and the old
        /// row moves to 4. The item has NewItem false, the shared TypeList and Type "". Nothing
        /// happens without a selection or on the placeholder row.
        /// </summary>
        public void InsertAtSelectedRow()
        {
            try
            {
                if (dgRowSets.SelectedCells != null && dgRowSets.SelectedCells.Count > 0)
                {
                    var selCell = dgRowSets.SelectedCells[0];
                    if (selCell.Item is RowSetItem)
                    {
                        RowSetItem tmpItem = (RowSetItem)selCell.Item;
                        RowSetItem newItem = new RowSetItem(false) { TypeList = this.DataSource.TypeList };
                        DataSource.RowSetItems.Insert(DataSource.RowSetItems.IndexOf(tmpItem), newItem);
                    }
                }
            }
            catch (Exception ex)
            {
                appErrorHandler(ex);
            }
        }

        /// <summary>
        /// Items still flagged NewItem are removed without asking. Others go to
        /// RowSetRowBeforeRuleDelete first, and a cancel shows cancelReason through appErrorHandler
        /// and keeps the row. Unlike DeleteSelectedRow, this method has no try/catch, so exceptions
        /// reach the caller.
        /// </summary>
        public void DeleteRow(RowSetItem dataItem)
        {
            var proceed = true;

            if (!dataItem.NewItem && RowSetRowBeforeRuleDelete != null)
            {
                bool cancel = false;
                string cancelReason = "";
                this.RowSetRowBeforeRuleDelete.Invoke(dataItem.Id, ref cancel, ref cancelReason);
                if (cancel)
                {
                    // This Exception only carries the text to the message box and is never thrown,
                    // so the stack-trace part of the message is empty.
                    appErrorHandler(new Exception(cancelReason));
                    proceed = false;
                }
            }
            if (proceed)
                DataSource.RowSetItems.Remove(dataItem);
        }

        /// <summary>
        /// Applies the same veto and removal as DeleteRow to the row of the first selected cell.
        /// Nothing happens without a selection or on the placeholder row.
        /// </summary>
        public void DeleteSelectedRow()
        {
            try
            {
                if (dgRowSets.SelectedCells != null && dgRowSets.SelectedCells.Count > 0)
                {
                    var selCell = dgRowSets.SelectedCells[0];
                    if (selCell.Item is RowSetItem)
                    {
                        RowSetItem tmpItem = (RowSetItem)selCell.Item;

                        var proceed = true;
                        if(!tmpItem.NewItem && RowSetRowBeforeRuleDelete != null)
                        {
                            bool cancel = false;
                            string cancelReason = "";
                            this.RowSetRowBeforeRuleDelete.Invoke(tmpItem.Id, ref cancel, ref cancelReason);
                            if (cancel)
                            {
                                appErrorHandler(new Exception(cancelReason));
                                proceed = false;
                            }
                        }
                        if (proceed)
                            DataSource.RowSetItems.Remove(tmpItem);
                    }
                }
            }
            catch (Exception ex)
            {
                appErrorHandler(ex);
            }
        }

        /// <summary>
        /// Any end of a row edit, committed or cancelled, clears NewItem, so from then on deleting
        /// the row goes through the RowSetRowBeforeRuleDelete veto.
        /// </summary>
        private void dgRowSets_RowEditEnding(object sender, DataGridRowEditEndingEventArgs e)
        {
            if (e.Row.DataContext is RowSetItem)
            {
                ((RowSetItem)e.Row.DataContext).NewItem = false;
            }
        }

        /// <summary>
        /// Selects and focuses the cell at row 0, column 0 once the control is loaded, so keyboard
        /// shortcuts work straight away. It is skipped when there are no items or when the cell
        /// cannot be realized.
        /// </summary>
        private void MainWindow_Loaded(object sender, RoutedEventArgs e)
        {
            if (dgRowSets.Items.Count > 0)
            {
                var cellSet = GetCell(0, 0);
                if (cellSet != null)
                {
                    // Clearing first leaves exactly one selected cell, which the helpers that read
                    // SelectedCells[0] rely on.
                    dgRowSets.SelectedCells.Clear();
                    dgRowSets.SelectedCells.Add(new DataGridCellInfo(cellSet));
                    cellSet.Focus();
                }
            }
        }

        /// <summary>
        /// Shortcuts are handled only while a cell itself has focus. While a cell is in edit mode
        /// the key event starts in the editing control, so Ctrl+C/V/X, Delete and Insert keep their
        /// text-box behaviour there.
        /// </summary>
        private void dgRowSets_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                var source = e.OriginalSource;
                if (source is DataGridCell)
                {
                    // Keyboard.IsKeyDown reads the current key state, so either Ctrl key counts.
                    // Other keys pressed with Ctrl fall through to the Delete and Insert checks
                    // below.
                    if ((Keyboard.IsKeyDown(Key.LeftCtrl) || Keyboard.IsKeyDown(Key.RightCtrl)))
                    {
                        switch (e.Key)
                        {
                            case Key.C:
                                copyCell((DataGridCell)source);
                                e.Handled = true;
                                break;

                            case Key.V:
                                pasteCell((DataGridCell)source);
                                e.Handled = true;
                                break;

                            case Key.X:
                                cutCell((DataGridCell)source);
                                e.Handled = true;
                                break;
                        }
                    }

                    // Delete clears the field of the focused cell, not the row; marking the event
                    // handled also keeps the grid's own Delete handling from running. Removing a
                    // whole row is offered only through the context menu.
                    if (e.Key == Key.Delete)
                    {
                        deleteCell((DataGridCell)source);
                        e.Handled = true;
                    }
                    else if (e.Key == Key.Insert)
                    {
                        insertRow((DataGridCell)source);
                        e.Handled = true;
                    }
                }
            }
            catch (Exception ex)
            {
                appErrorHandler(ex);
            }
        }

        /// <summary>
        /// Builds a fresh context menu for the clicked cell on every right-button press, replacing
        /// the previous one. FindUpVisualTree climbs from the hit element inside the cell up to the
        /// cell itself. On a row with NewItem true, or on the placeholder row, the menu is still
        /// built but hidden.
        /// </summary>
        private void DgRowSets_MouseRightButtonDown(object sender, MouseButtonEventArgs e)
        {
            try
            {
                DataGridCell cell = FindUpVisualTree<DataGridCell>((DependencyObject)e.OriginalSource);
                if (cell != null)
                {
                    bool isnewRow = true;
                    if(cell.DataContext is RowSetItem)
                    {
                        isnewRow = (cell.DataContext as RowSetItem).NewItem;
                    }
                    cell.ContextMenu = getInsertMenu(cell, isnewRow);
                }
            }
            catch (Exception ex)
            {
                appErrorHandler(ex);
            }
        }

        /// <summary>
        /// The cell arrives through the MenuItem's Tag, set in getInsertMenu. These click handlers
        /// share the same helpers as the keyboard shortcuts.
        /// </summary>
        private void cut_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                DataGridCell cell = (DataGridCell)((MenuItem)e.OriginalSource).Tag;
                cutCell(cell);
            }
            catch (Exception ex)
            {
                appErrorHandler(ex);
            }
        }

        private void copy_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                DataGridCell cell = (DataGridCell)((MenuItem)e.OriginalSource).Tag;
                copyCell(cell);
            }
            catch (Exception ex)
            {
                appErrorHandler(ex);
            }
        }

        private void paste_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                DataGridCell cell = (DataGridCell)((MenuItem)e.OriginalSource).Tag;
                pasteCell(cell);
            }
            catch (Exception ex)
            {
                appErrorHandler(ex);
            }
        }

        private void insert_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                DataGridCell cell = (DataGridCell)((MenuItem)e.OriginalSource).Tag;
                insertRow(cell);
            }
            catch (Exception ex)
            {
                appErrorHandler(ex);
            }
        }

        /// <summary>
        /// Removes the whole row through DeleteRow, so the same delete veto applies.
        /// </summary>
        private void delete_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                RowSetItem rowSetItem = (RowSetItem)((DataGridCell)((MenuItem)e.OriginalSource).Tag).DataContext;
                DeleteRow(rowSetItem);
            }
            catch (Exception ex)
            {
                appErrorHandler(ex);
            }
        }

        /// <summary>
        /// Menu order is Cut, Copy, Paste, a separator, Insert Row, Delete Row, and each item
        /// carries the cell in Tag. InputGestureText only displays the shortcut; the keys
        /// themselves are handled in dgRowSets_PreviewKeyDown.
        /// </summary>
        private ContextMenu getInsertMenu(DataGridCell cell, bool isNewRow)
        {
            ContextMenu cMenu = new ContextMenu();
            if (isNewRow)
            {
                cMenu.Visibility = Visibility.Hidden;
            }

            MenuItem mItem = new MenuItem();
            mItem.Header = LangResource.GetResValue("EVDAVIAWPFUIMETRO_CONTEXTMENU_CUT", "Cut");
            mItem.InputGestureText = "Ctrl+X";
            mItem.Tag = cell;
            mItem.Click += cut_Click;
            cMenu.Items.Add(mItem);

            MenuItem cpyItem = new MenuItem();
            cpyItem.Header = LangResource.GetResValue("EVDAVIAWPFUIMETRO_CONTEXTMENU_COPY", "Copy");
            cpyItem.InputGestureText = "Ctrl+C";
            cpyItem.Tag = cell;
            cpyItem.Click += copy_Click;
            cMenu.Items.Add(cpyItem);

            MenuItem pstItem = new MenuItem();
            pstItem.Header = LangResource.GetResValue("EVDAVIAWPFUIMETRO_CONTEXTMENU_PASTE", "Paste");
            pstItem.InputGestureText = "Ctrl+V";
            pstItem.Tag = cell;
            pstItem.Click += paste_Click;
            cMenu.Items.Add(pstItem);

            Separator separator = new Separator();
            cMenu.Items.Add(separator);

            MenuItem mInsert = new MenuItem();
            mInsert.Header = LangResource.GetResValue("EVDAVIAWPFUIMETRO_CONTEXTMENU_INSERT", "Insert Row");
            mInsert.InputGestureText = "Insert";
            mInsert.Tag = cell;
            mInsert.Click += insert_Click;
            cMenu.Items.Add(mInsert);

            // This item has no gesture text, since the Delete key clears a cell rather than
            // removing the row.
            MenuItem mDelete = new MenuItem();
            mDelete.Header = LangResource.GetResValue("EVDAVIAWPFUIMETRO_CONTEXTMENU_DELETE", "Delete Row");
            mDelete.Tag = cell;
            mDelete.Click += delete_Click;
            cMenu.Items.Add(mDelete);

            return cMenu;
        }

        /// <summary>
        /// The field is chosen by the column's DisplayIndex: 1 is Description, 2 is Rule, and any
        /// other position, such as 0, does nothing. DisplayIndex follows on-screen order, so
        /// reordering columns changes which field a position maps to. An empty field is skipped,
        /// leaving the clipboard as it was; otherwise the text is copied and the field is set to
        /// "".
        /// </summary>
        private void cutCell(DataGridCell cell)
        {
            var clmn = cell.Column;
            RowSetItem rowSetItem = (RowSetItem)cell.DataContext;
            switch (clmn.DisplayIndex)
            {
                case 1:
                    if(!string.IsNullOrEmpty(rowSetItem.Description))
                    {
                        Clipboard.SetText(rowSetItem.Description);
                        // Indexing RowSetItems by IndexOf(rowSetItem) yields the same object as
                        // rowSetItem, since RowSetItem does not override Equals. The setter raises
                        // PropertyChanged, so the bound cell refreshes.
                        DataSource.RowSetItems[DataSource.RowSetItems.IndexOf(rowSetItem)].Description = "";
                    }
                    break;
                case 2:
                    if(!string.IsNullOrEmpty(rowSetItem.Rule))
                    {
                        Clipboard.SetText(rowSetItem.Rule);
                        DataSource.RowSetItems[DataSource.RowSetItems.IndexOf(rowSetItem)].Rule = "";
                    }
                    break;
            }
        }

        /// <summary>
        /// Uses the same column mapping and empty-field skip as cutCell, but leaves the value in
        /// place.
        /// </summary>
        private void copyCell(DataGridCell cell)
        {
            var clmn = cell.Column;
            RowSetItem rowSetItem = (RowSetItem)cell.DataContext;
            switch (clmn.DisplayIndex)
            {
                case 1:
                    if (!string.IsNullOrEmpty(rowSetItem.Description))
                    {
                        Clipboard.SetText(rowSetItem.Description);
                    }
                    break;
                case 2:
                    if (!string.IsNullOrEmpty(rowSetItem.Rule))
                    {
                        Clipboard.SetText(rowSetItem.Rule);
                    }
                    break;
            }
        }

        /// <summary>
        /// On an existing row, the clipboard text replaces Description (position 1) or Rule
        /// (position 2). Clipboard.GetText gives "" when the clipboard holds no text, which clears
        /// the field. A pasted Rule is set directly and so is not offered to
        /// RowSetRowBeforeRuleEditEnd.
        /// </summary>
        private void pasteCell(DataGridCell cell)
        {
            var clmn = cell.Column;
            if (cell.DataContext is RowSetItem)
            {
                RowSetItem rowSetItem = (RowSetItem)cell.DataContext;
                switch (clmn.DisplayIndex)
                {
                    case 1:
                        DataSource.RowSetItems[DataSource.RowSetItems.IndexOf(rowSetItem)].Description = Clipboard.GetText();
                        break;
                    case 2:
                        DataSource.RowSetItems[DataSource.RowSetItems.IndexOf(rowSetItem)].Rule = Clipboard.GetText();
                        break;
                }
            }
            else //newitem
            {
                // On the placeholder row, the grid is put into edit mode so it creates the row's
                // item. The text is then written to the item of the first selected cell, and the
                // edit is committed.
                switch (clmn.DisplayIndex)
                {
                    case 1:
                        dgRowSets.BeginEdit();
                        ((RowSetItem)dgRowSets.SelectedCells[0].Item).Description = Clipboard.GetText();
                        dgRowSets.CommitEdit();
                        break;
                    case 2:
                        dgRowSets.BeginEdit();
                        ((RowSetItem)dgRowSets.SelectedCells[0].Item).Rule = Clipboard.GetText();
                        dgRowSets.CommitEdit();
                        break;
                }
            }
        }

        /// <summary>
        /// Clears Description or Rule using the same DisplayIndex mapping as cutCell; only the
        /// Delete key calls it.
        /// </summary>
        private void deleteCell(DataGridCell cell)
        {
            var clmn = cell.Column;
            RowSetItem rowSetItem = (RowSetItem)cell.DataContext;
            switch (clmn.DisplayIndex)
            {
                case 1:
                    if (!string.IsNullOrEmpty(rowSetItem.Description))
                    {
                        DataSource.RowSetItems[DataSource.RowSetItems.IndexOf(rowSetItem)].Description = "";
                    }
                    break;
                case 2:
                    if (!string.IsNullOrEmpty(rowSetItem.Rule))
                    {
                        DataSource.RowSetItems[DataSource.RowSetItems.IndexOf(rowSetItem)].Rule = "";
                    }
                    break;
            }
        }

        /// <summary>
        /// Adds a blank row (NewItem false, shared TypeList) above the cell's row, or appends it at
        /// the end when the cell is on the placeholder row.
        /// </summary>
        private void insertRow(DataGridCell cell)
        {
            if (cell.DataContext is RowSetItem)
            {
                RowSetItem rowSetItem = (RowSetItem)cell.DataContext;

                RowSetItem newItem = new RowSetItem(false) { TypeList = this.DataSource.TypeList };
                DataSource.RowSetItems.Insert(DataSource.RowSetItems.IndexOf(rowSetItem), newItem);
            }
            else
            {
                RowSetItem newItem = new RowSetItem(false) { TypeList = this.DataSource.TypeList };
                DataSource.RowSetItems.Add(newItem);
            }
        }

        /// <summary>
        /// Returns the cell at a row index and column index, or null when the row cannot be
        /// realized. Under virtualization the cell may not exist yet, so its lookup is retried once
        /// after ScrollIntoView.
        /// </summary>
        public DataGridCell GetCell(int row, int column)
        {
            DataGridRow rowContainer = GetRow(row);

            if (rowContainer != null)
            {
                DataGridCellsPresenter presenter = GetVisualChild<DataGridCellsPresenter>(rowContainer);

                // try to get the cell but it may possibly be virtualized
                DataGridCell cell = (DataGridCell)presenter.ItemContainerGenerator.ContainerFromIndex(column);
                if (cell == null)
                {
                    // now try to bring into view and retrieve the cell
                    dgRowSets.ScrollIntoView(rowContainer, dgRowSets.Columns[column]);
                    cell = (DataGridCell)presenter.ItemContainerGenerator.ContainerFromIndex(column);
                }
                return cell;
            }
            return null;
        }

        /// <summary>
        /// ContainerFromIndex returns null for rows not generated yet, so the lookup is retried
        /// once after scrolling. The retry may still return null, which GetCell checks, and
        /// Items[index] throws for an index outside the items.
        /// </summary>
        public DataGridRow GetRow(int index)
        {
            DataGridRow row = (DataGridRow)dgRowSets.ItemContainerGenerator.ContainerFromIndex(index);
            if (row == null)
            {
                // may be virtualized, bring into view and try again
                dgRowSets.ScrollIntoView(dgRowSets.Items[index]);
                row = (DataGridRow)dgRowSets.ItemContainerGenerator.ContainerFromIndex(index);
            }
            return row;
        }

        /// <summary>
        /// Searches depth-first: each child is tested, then its subtree is searched before its next
        /// sibling, and the first match is returned. Gives default(T), which is null, when nothing
        /// matches.
        /// </summary>
        private static T GetVisualChild<T>(Visual parent) where T : Visual
        {
            T child = default(T);

            int numVisuals = VisualTreeHelper.GetChildrenCount(parent);
            for (int i = 0; i < numVisuals; i++)
            {
                Visual v = (Visual)VisualTreeHelper.GetChild(parent, i);
                child = v as T;
                if (child == null)
                {
                    child = GetVisualChild<T>(v);
                }
                if (child != null)
                {
                    break;
                }
            }
            return child;
        }

        /// <summary>
        /// Walks parent links from initial until it finds an element of exactly type T; a subclass
        /// of T does not stop the walk. Returns null on reaching the root or when initial is null.
        /// </summary>
        private static T FindUpVisualTree<T>(DependencyObject initial) where T : DependencyObject
        {
            DependencyObject current = initial;

            while (current != null && current.GetType() != typeof(T))
            {
                current = VisualTreeHelper.GetParent(current);
            }

            return current as T;
        }

        /// <summary>
        /// Shows the message and stack trace in a Windows Forms message box. It is the error sink
        /// for the handlers in this class.
        /// </summary>
        void appErrorHandler(Exception ex)
        {
            System.Windows.Forms.MessageBox.Show(ex.Message + "\r\n" + ex.StackTrace);
        }

        /// <summary>
        /// Makes the row of the first selected cell the grid's SelectedItem, keeping row selection
        /// in step with cell selection.
        /// </summary>
        private void dgRowSets_MouseDown(object sender, MouseButtonEventArgs e)
        {
            try
            {
                if (dgRowSets.SelectedCells != null && dgRowSets.SelectedCells.Count > 0)
                {
                    var selCell = dgRowSets.SelectedCells[0];
                    if (selCell.Item is RowSetItem)
                    {
                        RowSetItem tmpItem = (RowSetItem)selCell.Item;
                        dgRowSets.SelectedItem = tmpItem;
                    }
                }
            }
            catch (Exception ex)
            {
                appErrorHandler(ex);
            }
        }
    }

    /// <summary>
    /// Bindable row model. Each setter raises PropertyChanged with the property name, even when the
    /// value has not changed, so bound cells refresh.
    /// </summary>
    public class RowSetItem : INotifyPropertyChanged
    {
        /// <summary>
        /// True for rows not yet through a row edit (see dgRowSets_RowEditEnding). Such rows skip
        /// the delete veto and get a hidden context menu.
        /// </summary>
        private bool _newItem;
        private string _id;
        private string _description;
        private string _type;
        private string _rule;

        /// <summary>
        /// Holds the choices for Type. The grid assigns DataSource.TypeList to the rows it creates,
        /// so those rows share one collection.
        /// </summary>
        public ObservableCollection<TypeItem> TypeList { get; set; }

        public bool NewItem
        {
            get
            {
                return _newItem;
            }
            set
            {
                _newItem = value;
                NotifyPropertyChanged("NewItem");
            }
        }
        public string Id
        {
            get
            {
                return _id;
            }
            set
            {
                _id = value;
                NotifyPropertyChanged("Id");
            }
        }
        public string Description
        {
            get
            {
                return _description;
            }
            set
            {
                _description = value;
                NotifyPropertyChanged("Description");
            }
        }
        public string Type
        {
            get
            {
                return _type;
            }
            set
            {
                _type = value;
                NotifyPropertyChanged("Type");
            }
        }
        public string Rule
        {
            get
            {
                return _rule;
            }
            set
            {
                _rule = value;
                NotifyPropertyChanged("Rule");
            }
        }

        /// <summary>
        /// Used when no flag is given, so rows built this way start as new. All strings start as
        /// "", and each item gets its own empty TypeList until it is replaced.
        /// </summary>
        public RowSetItem()
        {
            this.NewItem = true;
            this.Id = "";
            this.Description = "";
            this.Type = "";
            this.Rule = "";
            this.TypeList = new ObservableCollection<TypeItem>();
        }
        public RowSetItem(bool newItem)
        {
            this.NewItem = newItem;
            this.Id = "";
            this.Description = "";
            this.Type = "";
            this.Rule = "";
            this.TypeList = new ObservableCollection<TypeItem>();
        }
        /// <summary>
        /// Stores the strings as given, including null.
        /// </summary>
        public RowSetItem(string id, string description, string type, string rule, bool newItem)
        {
            this.NewItem = newItem;
            this.Id = id;
            this.Description = description;
            this.Type = type;
            this.Rule = rule;
            this.TypeList = new ObservableCollection<TypeItem>();
        }

        /// <summary>
        /// For example, Id "7", Description "Cash" and Rule "A" give "7: Cash - A"; Type is not
        /// included.
        /// </summary>
        public override string ToString()
        {
            return this.Id + ": " + this.Description + " - " + this.Rule;
        }

        public event PropertyChangedEventHandler PropertyChanged;

        private void NotifyPropertyChanged(string PropertyName)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(PropertyName));
            }
        }

    }

    /// <summary>
    /// Value is what gets stored in RowSetItem.Type, as DgRowSets_InitializingNewItem does with the
    /// first entry of the list.
    /// </summary>
    public class TypeItem
    {
        public string DisplayName { get; set; }
        public string Value { get; set; }
        public TypeItem() { }
    }
}
