Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' The Metro wizard's frame. It opens on the layout list (load mode), on the layout named by the
''' form (edit mode) or on a new layout name, and moves between the screens on the operation
''' each one raises.
''' </summary>
Public Class WizardHomeMetro
    Inherits UserControl

    Public Event BringFormToFront()
    Public Event CloseForm()
    Public Event AppendTitle(ByVal TextToAppend As String)
    Public Event ShowHelp()

    Private WithEvents gChild As iMenuChild

    Public ReadOnly Property ChildHelpTopic As String
        Get
            If gChild Is Nothing Then Return ""
            Return gChild.ReturnHelpTopic()
        End Get
    End Property

    Private Sub WizardHomeMetro_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles Me.Loaded
        If gChild IsNot Nothing Then Exit Sub
        Dim frm As fmWizardMetro = System.Windows.Forms.Application.OpenForms.OfType(Of fmWizardMetro)().LastOrDefault()
        If frm IsNot Nothing AndAlso frm.EditMode Then
            gChild_ButtonClicked("ReportLayout", frm.EditFilename)
        ElseIf frm IsNot Nothing AndAlso frm.LoadMode Then
            gChild_ButtonClicked("LoadReport", "")
        Else
            gChild_ButtonClicked("NewReport", "")
        End If
    End Sub

    Private Sub ShowChild(ByVal Child As iMenuChild)
        If TypeOf gChild Is WizardReportLayoutMetro Then RemoveHandler DirectCast(gChild, WizardReportLayoutMetro).BringFormToFront, AddressOf Child_BringFormToFront
        gChild = Child
        If TypeOf Child Is WizardReportLayoutMetro Then AddHandler DirectCast(Child, WizardReportLayoutMetro).BringFormToFront, AddressOf Child_BringFormToFront
        Content = Child
        Child.InitMenuChild()
    End Sub

    Private Sub Child_BringFormToFront()
        RaiseEvent BringFormToFront()
    End Sub

    Private Sub gChild_ButtonClicked(ByVal Operation As String, ByVal Args As String) Handles gChild.ButtonClicked
        Select Case Operation
            Case "NewReport", "NewLayout"
                ShowChild(New WizardDialogNewNameMetro)
            Case "LoadReport", "MainMenu"
                ShowChild(New WizardLoadMetro)
                RaiseEvent AppendTitle("")
            Case "CopyReportLayout"
                ShowChild(New WizardDialogCopyName(Args))
            Case "ReportLayout"
                ShowChild(New WizardReportLayoutMetro(Me, Args))
                RaiseEvent AppendTitle(Args)
            Case "RunReport"
                RaiseEvent CloseForm()
                GenerateLayout(Args)
            Case "LAYOUT_GENERATOR_HELP"
                RaiseEvent ShowHelp()
            Case "EXIT", "CLOSE"
                RaiseEvent CloseForm()
        End Select
    End Sub

    ''' <summary>
    ''' Saves the layout on screen; True when there is none to save.
    ''' </summary>
    Public Function SaveReportLayout() As Boolean
        If TypeOf gChild Is WizardReportLayoutMetro Then Return DirectCast(gChild, WizardReportLayoutMetro).SaveLayout()
        Return True
    End Function

End Class
