Partial Public Class WizardReportLayoutMetro
    Inherits System.Windows.Controls.UserControl

    Friend WithEvents btnAddRowCalculation As System.Windows.Controls.Button

    Friend WithEvents btnRowsHelp As System.Windows.Controls.Button

    Friend WithEvents tbSetFirst As System.Windows.Controls.TextBlock

    Friend WithEvents topGroupBy As System.Windows.Controls.Border

    Friend WithEvents tbGroupBy1 As System.Windows.Controls.TextBlock

    Friend WithEvents tbRowGroup1Desc As System.Windows.Controls.TextBox

    Friend WithEvents btnSelectR1 As System.Windows.Controls.Button

    Friend WithEvents tcRows As System.Windows.Controls.TabControl

    Friend WithEvents tabAccountRows As System.Windows.Controls.TabItem

    Friend WithEvents lstRowDataItems As System.Windows.Controls.ListBox

    Friend WithEvents tabCalculationRows As System.Windows.Controls.TabItem

    Friend WithEvents lstRowCustomItems As System.Windows.Controls.ListBox

    Friend WithEvents gridSearch As System.Windows.Controls.Grid

    Friend WithEvents tbSearch As System.Windows.Controls.TextBlock

    Friend WithEvents txtFilter As System.Windows.Controls.TextBox

    Friend WithEvents btnCancelSearch As System.Windows.Controls.Button

    Friend WithEvents btnOkSearch As System.Windows.Controls.Button


    Friend WithEvents btnToggleCollapsed As System.Windows.Controls.Primitives.ToggleButton

    Friend WithEvents btnToggleCollapsedRows As System.Windows.Controls.Primitives.ToggleButton

    Friend WithEvents btnToggleCollapsedText As System.Windows.Controls.Primitives.ToggleButton


    Friend WithEvents btnLoad As System.Windows.Controls.Button

    Friend WithEvents canvasTopButtons As System.Windows.Controls.Canvas

    Friend WithEvents border5 As System.Windows.Controls.Border

    Friend WithEvents btnTestPageField As System.Windows.Controls.Button

    Friend WithEvents canvasRowGrouping As System.Windows.Controls.Canvas

    Friend WithEvents borderRowGrouping1 As System.Windows.Controls.Border


    Friend WithEvents borderRowGrouping2 As System.Windows.Controls.Border

    Friend WithEvents borderRowGrouping3 As System.Windows.Controls.Border

    Friend WithEvents borderPageField As System.Windows.Controls.Border

    Friend WithEvents borderSegments As System.Windows.Controls.Border

    Friend WithEvents borderFilter As System.Windows.Controls.Border

    Friend WithEvents borderValues As System.Windows.Controls.Border


    Friend WithEvents lstValues As System.Windows.Controls.ListBox

    Friend WithEvents btnAddValue As System.Windows.Controls.Button

    Friend WithEvents btnDeleteValue As System.Windows.Controls.Button


    Friend WithEvents border17 As System.Windows.Controls.Border

    Friend WithEvents txtNewValue As System.Windows.Controls.TextBox

    Friend WithEvents btnOk As System.Windows.Controls.Button

    Friend WithEvents ReportFilterSelector As System.Windows.Controls.Border

    Friend WithEvents tbReportFilter As System.Windows.Controls.TextBlock

    Friend WithEvents tbPageFieldDesc As System.Windows.Controls.TextBlock


    Friend WithEvents borderSelect4 As System.Windows.Controls.Border

    Friend WithEvents btnSelectPageField As System.Windows.Controls.Button

    Friend WithEvents DataFilterSelector As System.Windows.Controls.Border


    Friend WithEvents borderFilterButton As System.Windows.Controls.Border

    Friend WithEvents btnFilter As System.Windows.Controls.Button

    Friend WithEvents DataFilterSelector1 As System.Windows.Controls.Border

    Friend WithEvents tbDataFilterDesc As System.Windows.Controls.TextBlock

    Friend WithEvents borderSelect6 As System.Windows.Controls.Border

    Friend WithEvents btnSelectDataFilter As System.Windows.Controls.Button

    Friend WithEvents btnDataFilterValuesToggle As System.Windows.Controls.Button

    Friend WithEvents HeadingBacker As System.Windows.Controls.Border

    Friend WithEvents ReportTreeSelector As System.Windows.Controls.Border

    Friend WithEvents tbReportingTree As System.Windows.Controls.TextBlock

    Friend WithEvents tbReportingTreeDesc As System.Windows.Controls.TextBlock

    Friend WithEvents borderSelect7 As System.Windows.Controls.Border

    Friend WithEvents btnSelectReportingTree As System.Windows.Controls.Button

    Friend WithEvents rowSets As System.Windows.Controls.TabItem

    Friend WithEvents gridRowSets As System.Windows.Controls.Grid

End Class
