' Fills in the reporting tree editor's headings and button captions once the control loads,
' reading each from the shared resource lookup in modResource and falling back to built-in English
' text when no loaded entry matches.
Imports System.Windows
Imports System.Windows.Controls
Imports ValmeVex.Excel
Imports ValmeVex.Excel.ExtensionMethods


Partial Public Class ReportingTreeBase

    Private Sub UserControl_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded
        txtEditReportingTree.Text = modResource.GetResValue("EDIT_REPORTING_TREE_REPORTINGTREEBASE", "Edit Reporting Tree")
        txtReportingTreeUnits.Text = modResource.GetResValue("REPORTING_TREE_UNITS_REPORTINGTREEBASE", "Reporting Tree Units")
        txtReportingTreeUnitPreview.Text = modResource.GetResValue("REPORTING_TREE_UNIT_PREVIEW_REPORTINGTREEBASE", "Reporting Tree Unit Preview")

        ' The button names differ from their captions: btnSave shows OK and btnClose shows Cancel,
        ' each under its own resource key.
        btnSave.Content = modResource.GetResValue("OK_REPORTINGTREEBASE", "OK")
        btnClose.Content = modResource.GetResValue("CANCEL_REPORTINGTREEBASE", "Cancel")
        btnApply.Content = modResource.GetResValue("APPLY_REPORTINGTREEBASE", "Apply")
    End Sub

End Class
