Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports ExcelDesignerSIAddin
Imports SILevelFilter.Parsing
Imports SILevelFilter.Shared.Peg
Imports Syracuse.BusinessIntelligence.IO
Imports Syracuse.BusinessIntelligence.SIReporting.Writers
Imports Syracuse.BusinessIntelligence.Wizard
Imports System.Windows.Shapes
Imports Evdavia.NET.Integration.Interfaces
Imports ALX.ExcelDesignerSIAddin.Search
Imports ALX.ExcelDesignerSIAddin.Views
Imports Evdavia.NET.Integration.Excel.Base

Partial Public Class WizardReportLayoutMetro
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Each field is declared WithEvents, so a Handles clause can refer to it by name. Assigning a
    ''' new control to the field moves those handlers to that control, and assigning Nothing
    ''' detaches them. Renaming a field means every Handles clause that names it must be renamed
    ''' too.
    ''' </summary>
    Friend WithEvents btnRowGrouping5 As System.Windows.Controls.Primitives.ToggleButton

    Friend WithEvents border14 As System.Windows.Controls.Border

    Friend WithEvents btnRowGrouping3 As System.Windows.Controls.Primitives.ToggleButton

    ''' <summary>
    ''' rectRowTop and rectRowBottom are Shapes.Rectangle instances, which is why
    ''' System.Windows.Shapes is imported; they draw a filled or stroked area and hold no content.
    ''' </summary>
    Friend WithEvents rectRowTop As System.Windows.Shapes.Rectangle

    Friend WithEvents rectRowBottom As System.Windows.Shapes.Rectangle

    Friend WithEvents loadAnimRows As LoadingAnimation

    Friend WithEvents loadIconRows As LoadingIcon

    Friend WithEvents borderDetails As System.Windows.Controls.Border

    ''' <summary>
    ''' txtInfo is a TextBox, so users can edit it unless IsReadOnly is set; the TextBlock fields
    ''' further down only display text.
    ''' </summary>
    Friend WithEvents txtInfo As System.Windows.Controls.TextBox

    Friend WithEvents border9 As System.Windows.Controls.Border

    Friend WithEvents btnSaveLayout As System.Windows.Controls.Button

    ''' <summary>
    ''' border9_Copy is a separate field and control, so a Handles clause naming border9 does not
    ''' fire for it.
    ''' </summary>
    Friend WithEvents border9_Copy As System.Windows.Controls.Border

    Friend WithEvents btnRunReport As System.Windows.Controls.Button

    ''' <summary>
    ''' btnToggleCollapsedAll is a plain Button rather than a ToggleButton, so any on/off state it
    ''' switches is kept in code instead of in IsChecked.
    ''' </summary>
    Friend WithEvents btnToggleCollapsedAll As System.Windows.Controls.Button

    ''' <summary>
    ''' ToggleButton.IsChecked is a nullable Boolean, so code that reads it must handle Nothing, the
    ''' value a three-state button takes in its indeterminate state.
    ''' </summary>
    Friend WithEvents btnGroupingCustom As System.Windows.Controls.Primitives.ToggleButton

    Friend WithEvents btnQuartersCustom As System.Windows.Controls.Primitives.ToggleButton

    ''' <summary>
    ''' CheckBox derives from ToggleButton, so cbSubtotalsBottom and the other check boxes have the
    ''' same nullable IsChecked.
    ''' </summary>
    Friend WithEvents cbSubtotalsBottom As System.Windows.Controls.CheckBox

    Friend WithEvents border As System.Windows.Controls.Border

    ''' <summary>
    ''' A Canvas places its children by the Canvas.Left and Canvas.Top attached properties and does
    ''' not stretch or arrange them to fit.
    ''' </summary>
    Friend WithEvents canvasTabs As System.Windows.Controls.Canvas

    ''' <summary>
    ''' A TabControl shows the content of only its selected TabItem at a time.
    ''' </summary>
    Friend WithEvents tcRowColumns As System.Windows.Controls.TabControl

    Friend WithEvents tiLayoutOptions As System.Windows.Controls.TabItem

    Friend WithEvents optionsTextBlock As System.Windows.Controls.TextBlock

    Friend WithEvents btnLayoutOptionsHelp As System.Windows.Controls.Button

    Friend WithEvents lstLayoutOptions As System.Windows.Controls.ListBox

    Friend WithEvents gridShowDetail As System.Windows.Controls.Grid

    Friend WithEvents chkShowAccountDetail As System.Windows.Controls.CheckBox

    Friend WithEvents gridShowAccountDetailWarning As System.Windows.Controls.Grid

    ''' <summary>
    ''' Despite its name, this field is typed as TextBlock, not Grid, so it has a single text value
    ''' and no Children collection.
    ''' </summary>
    Friend WithEvents gridShowAccountDetailWarningToolTip As System.Windows.Controls.TextBlock

    Friend WithEvents chkShowSubtotalsAtBottom As System.Windows.Controls.CheckBox

    Friend WithEvents chkExcludeZeroDetailRows As System.Windows.Controls.CheckBox

    Friend WithEvents tiTextColumns As System.Windows.Controls.TabItem

    Friend WithEvents btnClearAllTextColumns As System.Windows.Controls.Button

    Friend WithEvents btnTextColumnsCommunity As System.Windows.Controls.Button

    Friend WithEvents btnTextColumnsHelp As System.Windows.Controls.Button

    Friend WithEvents lstDataItemsText As System.Windows.Controls.ListBox

    Friend WithEvents tbDescription As System.Windows.Controls.TextBlock

    Friend WithEvents tiColumns As System.Windows.Controls.TabItem

    Friend WithEvents btnAddSpacer As System.Windows.Controls.Button

    Friend WithEvents btnClearAllMeasureColumns As System.Windows.Controls.Button

    Friend WithEvents btnAddColumnCalculation As System.Windows.Controls.Button

    Friend WithEvents btnAddMultiple As System.Windows.Controls.Button

    Friend WithEvents btnColumnsHelp As System.Windows.Controls.Button

    ''' <summary>
    ''' tcColumns is a second TabControl, and its SelectedItem changes independently of
    ''' tcRowColumns.
    ''' </summary>
    Friend WithEvents tcColumns As System.Windows.Controls.TabControl

    Friend WithEvents tabFormulas As System.Windows.Controls.TabItem

    ''' <summary>
    ''' A StackPanel lays its children out one after another in insertion order, in a single
    ''' direction, without wrapping.
    ''' </summary>
    Friend WithEvents spGroupItems As System.Windows.Controls.StackPanel

    ''' <summary>
    ''' WPF unchecks other RadioButtons that share rbAll's GroupName, or its parent panel when no
    ''' GroupName is set.
    ''' </summary>
    Friend WithEvents rbAll As System.Windows.Controls.RadioButton

    Friend WithEvents lstDataItems As System.Windows.Controls.ListBox

    Friend WithEvents tabCalculations As System.Windows.Controls.TabItem

    Friend WithEvents lstCustomItems As System.Windows.Controls.ListBox

    Friend WithEvents borderGroupingButton As System.Windows.Controls.Border

    Friend WithEvents btnGrouping As System.Windows.Controls.Primitives.ToggleButton

    Friend WithEvents borderQuartersButton As System.Windows.Controls.Border

    Friend WithEvents btnQuarters As System.Windows.Controls.Primitives.ToggleButton

    Friend WithEvents tiRows As System.Windows.Controls.TabItem

    Friend WithEvents btnAddSpacerRows As System.Windows.Controls.Button

    ''' <summary>
    ''' Each of these fields is Nothing until a control is assigned to it, so handler code that
    ''' touches one earlier raises a NullReferenceException.
    ''' </summary>
    Friend WithEvents btnClearAllRowsColumns As System.Windows.Controls.Button

End Class
