' A wizard page of general settings that sets its captions when it loads and does no navigation
' itself. Each of its three buttons raises ButtonClicked with a page id and an empty value, and
' whoever handles that iMenuChild event decides what to show next.
Imports ValmeVex
Imports System.Windows.Controls

Partial Public Class WizardGenSettings
    Implements iMenuChild

    Public Event ButtonClicked(ByVal id As String, ByVal value As String) Implements iMenuChild.ButtonClicked

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnClose.Click
        ' The Back button reports the id "NewLayout", the page id that WizardNew's Settings button
        ' leads away from, rather than a close id.
        RaiseEvent ButtonClicked("NewLayout", "")

    End Sub

    Private Sub btnMainMenu_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnMainMenu.Click
        RaiseEvent ButtonClicked("MainMenu", "")

    End Sub

    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnNext.Click
        ' Next reports "RowColPage", the same id WizardNew's row and column button raises, so both
        ' lead a handler to the same page id.
        RaiseEvent ButtonClicked("RowColPage", "")

    End Sub

    Private Sub iMenuChild_InitMenuChild() Implements iMenuChild.InitMenuChild

    End Sub

    Public Function ReturnHelpTopic() As String Implements iMenuChild.ReturnHelpTopic
        Return ""
    End Function

    ''' <summary>
    ''' Captions are assigned here, not in XAML, and each GetResValue call pairs a resource key with
    ''' an English text.
    ''' </summary>
    Private Sub UserControl_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        tbGeneralSettings.Text = GetResValue("GENERAL_SETTINGS_WIZARDGENSETTINGS", "General Settings")
        lblLayoutSheetName.Content = GetResValue("LAYOUT_SHEET_NAME_WIZARDGENSETTINGS", "1. Layout / Sheet Name")
        lblAutoGenerate.Content = GetResValue("AUTO_GENERATE_WIZARDGENSETTINGS", "2. Auto Generate")
        lblAddToMenu.Content = GetResValue("ADD_TO_MENU_WIZARDGENSETTINGS", "3. Add to Menu")
        lblConvertToValues.Content = GetResValue("CONVERT_TO_VALUES_WIZARDGENSETTINGS", "4. Convert to values")

        btnMainMenu.Content = GetResValue("MAIN_MENU_WIZARDGENSETTINGS", "Main Menu")
        btnClose.Content = GetResValue("BACK_WIZARDGENSETTINGS", "Back")
        btnNext.Content = GetResValue("NEXT_WIZARDGENSETTINGS", "Next")
    End Sub

End Class
