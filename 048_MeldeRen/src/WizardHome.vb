Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' The classic wizard's frame. It shows one iMenuChild screen at a time, starting at the main
''' menu, and moves between the screens on the operation each one raises.
''' </summary>
Public Class WizardHome
    Inherits UserControl

    Public Event BringFormToFront()
    Public Event CloseForm()
    Public Event AppendTitle(ByVal TextToAppend As String)

    Private WithEvents gChild As iMenuChild

    Public Sub New()
        ShowChild(New WizardMenu(Me, True))
    End Sub

    Private Sub ShowChild(ByVal Child As iMenuChild)
        If TypeOf gChild Is WizardReportLayout Then RemoveHandler DirectCast(gChild, WizardReportLayout).BringFormToFront, AddressOf Child_BringFormToFront
        gChild = Child
        If TypeOf Child Is WizardReportLayout Then AddHandler DirectCast(Child, WizardReportLayout).BringFormToFront, AddressOf Child_BringFormToFront
        Content = Child
        Child.InitMenuChild()
    End Sub

    Private Sub Child_BringFormToFront()
        RaiseEvent BringFormToFront()
    End Sub

    Private Sub gChild_ButtonClicked(ByVal Operation As String, ByVal Args As String) Handles gChild.ButtonClicked
        Select Case Operation
            Case "NewReport", "NewLayout"
                ShowChild(New WizardDialogNewName)
            Case "LoadReport"
                ShowChild(New WizardLoad)
            Case "CopyReportLayout"
                ShowChild(New WizardDialogCopyName(Args))
            Case "ReportLayout"
                ShowChild(New WizardReportLayout(Me, Args))
                RaiseEvent AppendTitle(Args)
            Case "RowColPage"
                ShowChild(New WizardRowColPageSetup)
            Case "Settings"
                ShowChild(New WizardGenSettings)
            Case "MainMenu"
                ShowChild(New WizardMenu(Me, False, False))
                RaiseEvent AppendTitle("")
            Case "RunReport"
                RaiseEvent CloseForm()
                GenerateLayout(Args)
            Case "EXIT", "CLOSE"
                RaiseEvent CloseForm()
        End Select
    End Sub

    ''' <summary>
    ''' Saves the layout on screen; True when there is none to save.
    ''' </summary>
    Public Function SaveReportLayout() As Boolean
        If TypeOf gChild Is WizardReportLayout Then Return DirectCast(gChild, WizardReportLayout).SaveLayout()
        Return True
    End Function

    Public Sub ShowHelpFile()
        modHelpTopics.ShowHelpFileAtTopic(Nothing, gChild.ReturnHelpTopic())
    End Sub

End Class
