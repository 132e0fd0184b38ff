' Wizard page for choosing row, column and page grouping sources. Its captions are localized on
' load, and its navigation buttons report the user's choice through ButtonClicked as a destination
' name with an empty second argument. The page's data is a cRCPSetup taken from the canvas
' DataContext. That context must be set before InitMenuChild runs, because that call starts the
' setup's engine.
Imports System.ComponentModel
Imports System.Windows
Imports MeldeRen.Evdavia.Engines

Public Class WizardRowColPageSetup
    Implements iMenuChild

    Public Event ButtonClicked(ByVal sender As String, ByVal RID As String) Implements iMenuChild.ButtonClicked


    Public ReadOnly Property DataSource As cRCPSetup
        Get
            ' Reads the DataContext of CanvasDS rather than the control's own. CType throws if it
            ' holds another type and yields Nothing if it is unset.
            Return CType(CanvasDS.GetValue(FrameworkElement.DataContextProperty), cRCPSetup)
        End Get
    End Property

    Private Sub btnClose_Click(sender As Object, e As RoutedEventArgs) Handles btnClose.Click
        ' Back leads to the NewLayout destination, not to a generic previous step.
        RaiseEvent ButtonClicked("NewLayout", "")
    End Sub


    Private Sub btnMainMenu_Click(sender As Object, e As RoutedEventArgs) Handles btnMainMenu.Click
        RaiseEvent ButtonClicked("MainMenu", "")
    End Sub

    Private Sub btnNext_Click(sender As Object, e As RoutedEventArgs) Handles btnNext.Click
        RaiseEvent ButtonClicked("ReportLayout", "")
    End Sub

    Private Sub InitMenuChild() Implements iMenuChild.InitMenuChild
        DataSource.InitEngine()
    End Sub

    Public Function ReturnHelpTopic() As String Implements iMenuChild.ReturnHelpTopic
        ' An empty string means this page offers no help topic.
        Return ""
    End Function

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        tbRowsColumns.Text = GetResValue("ROWS_AND_COLUMNS_WIZARDROWCOLPAGESETUP", "Rows & Columns")
        tbRow.Text = GetResValue("ROW_WIZARDROWCOLPAGESETUP", "Row")
        lblSelectRowGroupingSource.Content = GetResValue("SELECT_ROW_GROUPING_SOURCE_WIZARDROWCOLPAGESETUP", "1. Select Row grouping source:")
        tbColumn.Text = GetResValue("COLUMN_WIZARDROWCOLPAGESETUP", "Column")
        lblSelectColumnGroupingSource.Content = GetResValue("SELECT_COLUMN_GROUPING_SOURCE_WIZARDROWCOLPAGESETUP", "Select Column grouping source:")
        tbPage.Text = GetResValue("PAGE_WIZARDROWCOLPAGESETUP", "Page")
        lblSelectPageFieldSource.Content = GetResValue("SELECT_PAGE_FIELD_SOURCE_WIZARDROWCOLPAGESETUP", "Select Page field source:")

        btnMainMenu.Content = GetResValue("MAIN_MENU_WIZARDROWCOLPAGESETUP", "Main Menu")
        btnClose.Content = GetResValue("BACK_WIZARDROWCOLPAGESETUP", "Back")
        btnNext.Content = GetResValue("NEXT_WIZARDROWCOLPAGESETUP", "Next")
    End Sub

End Class
