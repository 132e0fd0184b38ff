' Sets the captions of the reporting-tree editor's labels and buttons from GetResValue when it
' loads, with English text given in each call. It also lets the caller hide or show the unit
' preview area. HidePreview and ShowPreview are exact opposites, so calling either one again
' leaves the layout unchanged.
Imports System.Windows.Controls
Imports System.Windows

Partial Public Class ReportingTreeBase
    Inherits UserControl

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub UserControl_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) _
        Handles Me.Loaded
        txtEditReportingTree.Text = _
            GetResValue("EDIT_REPORTING_TREE_REPORTINGTREEBASE", "Edit Reporting Tree")
        txtReportingTreeUnits.Text = _
            GetResValue("REPORTING_TREE_UNITS_REPORTINGTREEBASE", "Reporting Tree Units")
        txtReportingTreeUnitPreview.Text = GetResValue(
            "REPORTING_TREE_UNIT_PREVIEW_REPORTINGTREEBASE", "Reporting Tree Unit Preview")
        btnSave.Content = GetResValue("OK_REPORTINGTREEBASE", "OK")
        btnClose.Content = GetResValue("CANCEL_REPORTINGTREEBASE", "Cancel")
        btnApply.Content = GetResValue("APPLY_REPORTINGTREEBASE", "Apply")
    End Sub

    ''' <summary>
    ''' The tree grid is stretched across two rows, and the preview heading and grid are collapsed,
    ''' so the tree fills the space the preview used.
    ''' </summary>
    Friend Sub HidePreview()
        Grid.SetRowSpan(gridTree, 2)
        txtReportingTreeUnitPreview.Visibility = Visibility.Collapsed
        gridPreview.Visibility = Visibility.Collapsed
    End Sub

    ''' <summary>
    ''' The tree grid goes back to a span of one row, which leaves room for the preview heading and
    ''' grid when they are shown again.
    ''' </summary>
    Friend Sub ShowPreview()
        Grid.SetRowSpan(gridTree, 1)
        txtReportingTreeUnitPreview.Visibility = Visibility.Visible
        gridPreview.Visibility = Visibility.Visible
    End Sub
End Class
