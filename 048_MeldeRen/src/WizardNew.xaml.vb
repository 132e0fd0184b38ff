' The first page of the new-layout wizard, which sets its captions when it loads. Each of its five
' buttons raises ButtonClicked with its own id and an empty value. The ids are "CLOSE",
' "RowColPage", "Settings", "ReportLayout" and "RunReport", and a handler of the iMenuChild event
' must match these exact strings to act on them.
Imports ValmeVex
Imports System.Resources
Imports System.Windows

Public Class WizardNew
    Implements iMenuChild

    Public Event ButtonClicked(ByVal id As String, ByVal value As String) Implements iMenuChild.ButtonClicked

    Public Function ReturnHelpTopic() As String Implements iMenuChild.ReturnHelpTopic
        Return ""
    End Function
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnClose.Click
        ' "CLOSE" is the only id here written in capitals, so a handler that compares ids must use
        ' this exact spelling.
        RaiseEvent ButtonClicked("CLOSE", "")

    End Sub

    Private Sub btnRowColPage_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnRowColPage.Click
        RaiseEvent ButtonClicked("RowColPage", "")

    End Sub
    Private Sub btnSettings_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnSettings.Click
        ' The "Settings" id leads to the general-settings page, whose Back button answers with
        ' "NewLayout".
        RaiseEvent ButtonClicked("Settings", "")
    End Sub

    Private Sub btnLayout_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnLayout.Click
        RaiseEvent ButtonClicked("ReportLayout", "")
    End Sub

    Private Sub btnRun_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnRun.Click
        RaiseEvent ButtonClicked("RunReport", "")
    End Sub

    Private Sub iMenuChild_InitMenuChild() Implements iMenuChild.InitMenuChild

    End Sub

    ''' <summary>
    ''' Each caption pairs a resource key ending in _WIZARDNEW with English text, keeping its keys
    ''' apart from those of the settings page.
    ''' </summary>
    Private Sub UserControl_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        tbNewLayout.Text = GetResValue("NEW_LAYOUT_WIZARDNEW", "New Layout")

        btnSettings.Content = GetResValue("GENERAL_SETTINGS_WIZARDNEW", "General Settings")
        btnRowColPage.Content = GetResValue("ROW__COLUMN_PAGE_SETUP_WIZARDNEW", "Row, Column and Page Setup")
        btnLayout.Content = GetResValue("DESIGN_LAYOUT_WIZARDNEW", "Design Layout")
        btnClose.Content = GetResValue("BACK_WIZARDNEW", "Back")
        ' The button shown as "Generate Layout" raises the id "RunReport", so its caption and its
        ' event id differ.
        btnRun.Content = GetResValue("RUN_WIZARDNEW", "Generate Layout")

    End Sub
End Class
