' Hosts a layout manager for the active workbook and turns its clicks into ButtonClicked events or
' prompts shown on this page. Edit, generate and help clicks go straight to the menu host as
' ButtonClicked, with an action name and usually the selected layout name. Delete goes through a
' yes/no question overlay, and duplicate goes through a text-input overlay. Each overlay stores a
' tag saying what the answer is for, and the matching handler reads that tag to decide what to do.
' A copy name is checked before copying, and a failed check shows a message tagged BackToInput
' whose OK reopens the input box.
Imports System.Windows
Imports System.Windows.Media.Animation

Imports Evdavia.NET.WpfUi.Publishing
Imports System.Windows.Controls

Imports ValmeVex.ExcelFunctions.RDAtoRDBridge
Imports Microsoft.Office.Interop

Partial Public Class WizardLoadMetro
  Implements iMenuChild

#Region "Properties"
  ''' <summary>
  ''' Raised with an action name and an argument, which the menu host acts on.
  ''' </summary>
  Public Event ButtonClicked As iMenuChild.ButtonClickedEventHandler Implements iMenuChild.ButtonClicked
#End Region

#Region "Public Subs"
  Public Sub New()
    InitializeComponent()
    ' The manager reads the active workbook now, so it reflects the workbook that was active when
    ' this page was created.
    ShowLayoutManager()
  End Sub
#End Region

#Region "Private Subs"
  ''' <summary>
  ''' Set once in ShowLayoutManager; every handler below relies on its SelectedLayout and
  ''' DataSource.
  ''' </summary>
  Private manageL As ucManageLayouts

  Private Sub ShowLayoutManager()
    manageL = New ucManageLayouts(Globals.ThisAddIn.Application.ActiveWorkbook)
    manageL.HorizontalAlignment = HorizontalAlignment.Stretch
    manageL.VerticalAlignment = VerticalAlignment.Stretch
    gridLayouts.Children.Add(manageL)

    ' Each manager click is routed to one handler below. Edit, generate and help raise
    ' ButtonClicked; delete and duplicate open an overlay first.
    AddHandler manageL.EditClick, AddressOf manageLEdit_Click
    AddHandler manageL.DeleteClick, AddressOf manageLDelete_Click
    AddHandler manageL.GenerateClick, AddressOf manageLGenerate_Click
    AddHandler manageL.DuplicateClick, AddressOf manageLDuplicate_Click
    AddHandler manageL.HelpClick, AddressOf manageLHelp_Click
  End Sub

  Private Sub WizardLoad_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
  End Sub
#End Region

#Region "Menu Interface"
  Private Sub InitMenuChild() Implements iMenuChild.InitMenuChild

  End Sub

  Private Function ReturnHelpTopic() As String Implements iMenuChild.ReturnHelpTopic
    Return GetHelpTopicValue("LAYOUT_GENERATOR_MANAGE_LAYOUTS")
  End Function
#End Region

#Region "Manage Layout Click Handlers"

  Private Sub btnCopyLayout_Click(sender As Object, e As RoutedEventArgs)
    ' The layout name comes from the Tag of the button's parent, so the button must sit directly
    ' in a StackPanel whose Tag holds the name.
    Dim sp As StackPanel = CType(CType(sender, Controls.Button).Parent, StackPanel)

    RaiseEvent ButtonClicked("CopyReportLayout", CStr(sp.Tag))
  End Sub

  Private Sub manageLEdit_Click(sender As Object, e As EventArgs)
    RaiseEvent ButtonClicked("ReportLayout", manageL.SelectedLayout.Name)
  End Sub

  Private Sub manageLDelete_Click(sender As Object, e As EventArgs)
    ' Nothing is deleted here; the "DeleteLayout" tag sends the Yes answer to QuestionConfirmed.
    ' For layout "Sales" the prompt reads "Are you sure you want to permanently delete the layout
    ' 'Sales' ?".
    AskQuestion(String.Format(GetResValue("EVDAVIAWIZARD_WIZARDLOAD_PERMANENTLY_DELETE_LAYOUT", "Are you sure you want to permanently delete the layout '{0}' ?"), manageL.SelectedLayout.Name), "DeleteLayout")
  End Sub

  Private Sub manageLGenerate_Click(sender As Object, e As EventArgs)
    RaiseEvent ButtonClicked("RunReport", manageL.SelectedLayout.Name)
  End Sub

  Private Sub manageLDuplicate_Click(sender As Object, e As EventArgs)
    ' An empty default makes BeginCopyLayout suggest "Copy of" plus the selected name.
    BeginCopyLayout("")
  End Sub

  Private Sub manageLHelp_Click(sender As Object, e As EventArgs)
    RaiseEvent ButtonClicked("LAYOUT_GENERATOR_HELP", "")
  End Sub

#End Region

#Region "Question Prompt"
  Private Sub AskQuestion(Question As String, AnsweredTag As String)
    qcMain.AskQuestion(Question, "", "Yes", "No")
    qcMain.IsHitTestVisible = True
    qcMain.Tag = AnsweredTag

    ' The blocker rectangle is shown while the question is open and hidden again by HideQuestion.
    rectBlockerMessage.Visibility = Visibility.Visible

    Dim oAnimation As DoubleAnimation = New DoubleAnimation(1, TimeSpan.FromSeconds(1))
    qcMain.BeginAnimation(UIElement.OpacityProperty, oAnimation)
  End Sub

  Private Sub HideQuestion()
    Dim oAnimation As DoubleAnimation = New DoubleAnimation(0, TimeSpan.FromSeconds(0.2))
    qcMain.BeginAnimation(UIElement.OpacityProperty, oAnimation)
    ' Hit testing is turned off at once rather than after the 0.2-second fade, so the fading
    ' overlay takes no clicks.
    qcMain.IsHitTestVisible = False

    rectBlockerMessage.Visibility = Visibility.Collapsed
  End Sub

  Private Sub qcMain_NoClick() Handles qcMain.NoClick
    HideQuestion()
    QuestionDenied()
  End Sub

  Private Sub qcMain_YesClick() Handles qcMain.YesClick
    HideQuestion()
    QuestionConfirmed()
  End Sub

#End Region

#Region "Question Handlers"
  ''' <summary>
  ''' The tag is read and cleared before acting, so a later Yes with no new question does nothing.
  ''' Only "DeleteLayout" acts, and errors go to AppErrorHandler.
  ''' </summary>
  Private Sub QuestionConfirmed()
    Dim sTag As String

    Try
      sTag = CStr(qcMain.Tag)
      qcMain.Tag = ""

      Select Case sTag
        Case "DeleteLayout"
          manageL.DataSource.DeleteLayout(manageL.SelectedLayout.Name)
          ' The ribbon menus are refreshed after the set of layouts changes.
          UpdateRibbonMenus()
      End Select
    Catch ex As Exception
      AppErrorHandler(ex.Message)
    End Try
  End Sub

  Private Sub QuestionDenied()
    qcMain.Tag = ""
  End Sub

#End Region

#Region "Message Input"

  ''' <summary>
  ''' With "Sales" selected and no default, the input is prefilled with "Copy of Sales". A non-empty
  ''' DefaultText, such as text typed before a failed check, is used as it is.
  ''' </summary>
  Private Sub BeginCopyLayout(Optional DefaultText As String = "")
    If String.IsNullOrEmpty(DefaultText) Then
      ShowMessageInput(GetResValue("EVDAVIAWIZARD_ENTER_LAYOUTNAME", "Enter New Layout Name:"), String.Format(GetResValue("EVDAVIAWIZARD_ENTER_COPYOFLAYOUTNAME_DEFAULTCOPYNAME", "Copy of {0}"), manageL.SelectedLayout.Name), "CopyLayout")
    Else
      ShowMessageInput(GetResValue("EVDAVIAWIZARD_ENTER_LAYOUTNAME", "Enter New Layout Name:"), DefaultText, "CopyLayout")
    End If
  End Sub

  ''' <summary>
  ''' Uses the same overlay steps as AskQuestion, but on mcMain in input mode. The tag tells
  ''' mcMain_OkClick what to do with the entered text.
  ''' </summary>
  Private Sub ShowMessageInput(Message As String, DefaultText As String, Tag As String)
    mcMain.GoToInputMode(Message, DefaultText)
    mcMain.IsHitTestVisible = True
    mcMain.Tag = Tag

    rectBlockerMessage.Visibility = Visibility.Visible

    Dim oAnimation As DoubleAnimation = New DoubleAnimation(1, TimeSpan.FromSeconds(1))
    mcMain.BeginAnimation(UIElement.OpacityProperty, oAnimation)
  End Sub

  ''' <summary>
  ''' Message mode of the same overlay; tagged BackToInput, its OK reopens the name input.
  ''' </summary>
  Private Sub ShowMessage(Message As String, Tag As String)
    mcMain.GoToMessageMode(Message)
    mcMain.IsHitTestVisible = True
    mcMain.Tag = Tag

    rectBlockerMessage.Visibility = Visibility.Visible

    Dim oAnimation As DoubleAnimation = New DoubleAnimation(1, TimeSpan.FromSeconds(1))
    mcMain.BeginAnimation(UIElement.OpacityProperty, oAnimation)
  End Sub

  Private Sub HideMessage()
    Dim oAnimation As DoubleAnimation = New DoubleAnimation(0, TimeSpan.FromSeconds(0.2))
    mcMain.BeginAnimation(UIElement.OpacityProperty, oAnimation)
    mcMain.IsHitTestVisible = False

    rectBlockerMessage.Visibility = Visibility.Collapsed
  End Sub

  Private Sub mcMain_OkClick(Input As String) Handles mcMain.OkClick
    HideMessage()

    ' A missing or empty tag means OK only closes the overlay.
    If mcMain.Tag Is Nothing OrElse String.IsNullOrEmpty(CStr(mcMain.Tag)) Then Return

    Dim sTag As String
    sTag = CStr(mcMain.Tag)

    Select Case sTag
      Case "CopyLayout"
        CopyLayout(Input)
      Case "BackToInput"
        ' Reopens the input with the text last typed, so the user can correct the name.
        BeginCopyLayout(mcMain.tbInputText)
    End Select
  End Sub

  Private Sub mcMain_CancelClick() Handles mcMain.CancelClick
    HideMessage()
  End Sub

#End Region

#Region "Copy Layout"

  ''' <summary>
  ''' Checks run in order: empty, illegal characters, then existing name. The first failure shows a
  ''' message tagged BackToInput. On success the selected layout is copied to the new name, the
  ''' ribbon is refreshed, and the same "ReportLayout" action as Edit is raised with the new name.
  ''' </summary>
  Private Sub CopyLayout(Name As String)
    Try
      If String.IsNullOrEmpty(Name) Then
        ShowMessage(GetResValue("NO_NAME_SPECIFIED_WIZARDDIALOGNEWNAME_CHECKLAYOUTNAME", "No Name Specified"), "BackToInput")
      ElseIf ContainsIllegalChars(Name, True) Then
        ShowMessage(GetResValue("NAME_CONTAINS_ILLEGAL_CHAR_WIZARDDIALOGNEWNAME_CHECKLOAYOUTNAME", "Name Contains Illegal Characters"), "BackToInput")
      ElseIf manageL.DataSource.LayoutNameExists(Name) Then
        ShowMessage(GetResValue("NAME_ALREADY_EXISTS_WIZARDDIALOGNEWNAME_CHECKLAYOUTNAME", "Name Already Exists"), "BackToInput")
      Else
        manageL.DataSource.CopyLayout(manageL.SelectedLayout.Name, Name)
        UpdateRibbonMenus()
        RaiseEvent ButtonClicked("ReportLayout", Name)
      End If

    Catch ex As Exception
      ' Any failure during the copy goes to AppErrorHandler with "CopyLayout" as context.
      AppErrorHandler(ex.Message, "CopyLayout")
    End Try

  End Sub

#End Region

End Class
