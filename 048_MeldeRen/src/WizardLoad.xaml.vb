' A WPF control for choosing a layout: it fills its labels and buttons with resource text and
' turns button clicks into ButtonClicked events. Each event carries a mode string and the Tag of
' the clicked button's parent StackPanel. Deleting a layout first asks for confirmation.
' AskQuestion keeps the pending action in qcMain.Tag and the clicked control in gridLoad.Tag. The
' Yes and No handlers hide the question, and then QuestionConfirmed or QuestionDenied reads and
' clears that state. The layout data is the cLoadLayout set as gridLoad's DataContext.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Animation
Imports MeldeRen.SIAddin
Imports MeldeRen.Wizard.Usercontrols
Imports MeldeRen.Evdavia.Engines
Imports MeldeRen.Utilities
Imports MeldeRen.BaseFiles
Imports System.ComponentModel
Imports MeldeRen.ExcelReportPublishing
Imports MeldeRen.Evdavia.ITS
Imports MeldeRen.Evdavia.NETClass
Imports MeldeRen.Wizard.ViewModels
Imports System.Windows.Threading
Imports MeldeRen.Evdavia.Data.ViewModels
Imports MeldeRen.Evdavia.Reports

''' <summary>
''' A control to select a layout to load, or to edit a preset if we are in a financial wizard.
''' </summary>
Partial Public Class WizardLoad
  Inherits UserControl
  Implements iMenuChild

  ''' <summary>
  ''' Hosts tell clicks apart by sMode: "CLOSE", "ReportLayout", "CopyReportLayout" or "RunReport".
  ''' The tag is empty for CLOSE.
  ''' </summary>
  Public Event ButtonClicked(sMode As String, tag As String) Implements iMenuChild.ButtonClicked

  Dim Test As New ResourceItem

  Public ReadOnly Property DataSource As cLoadLayout
    Get
      ' CType throws if the DataContext holds another type, and this returns Nothing if no
      ' DataContext is set.
      Return CType(gridLoad.GetValue(DataContextProperty), cLoadLayout)
    End Get
  End Property

  Private Sub WizardLoad_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
    ' Each text is looked up by key, and the second argument is the text passed as the default.
    textBlock.Text = modResource.GetResValue("LOAD_LAYOUT_WIZARDLOAD", "Load Layout")
    lblActualBudgetVariance.Content = GetResValue("ACTUAL_BUDGET_VARIANCE_WIZARDLOAD", "Actual / Budget / Variance / Blank 1-12 & YTD")
    lblActualPriorBlank.Content = GetResValue("ACTUAL_PRIOR_BLANK_WIZARDLOAD", "Actual / Prior / Blank 1-12 & YTD")
    lblActualBudgetPior.Content = GetResValue("ACTUAL_BUDGET_PRIOR_WIZARDLOAD", "Actual / Budget / Prior / Blank 1-12 & YTD")
    lblActual.Content = GetResValue("ACTUAL_WIZARDLOAD", "ACtual 1-12 & YTD")
    lblActualBlankBudget.Content = GetResValue("ACTUAL_BLANK_BUDGET_WIZARDLOAD", "Actual 1-12 / Blank / Budget 1-12 & YTD")

    btnPreset1_BS.Content = GetResValue("EDIT_LAYOUT1_WIZARDLOAD", "Edit Layout")
    btnPreset1_IS.Content = GetResValue("COPY_LAYOUT1_WIZARDLOAD", "Copy Layout")
    btnPreset1_Run.Content = GetResValue("GENERATE1_WIZARDLOAD", "Generate")

    btnPreset2_BS.Content = GetResValue("EDIT_LAYOUT2_WIZARDLOAD", "Edit Layout")
    btnPreset2_IS.Content = GetResValue("COPY_LAYOUT2_WIZARDLOAD", "Copy Layout")
    btnPreset2_Run.Content = GetResValue("GENERATE2_WIZARDLOAD", "Generate")

    btnPreset3_BS.Content = GetResValue("EDIT_LAYOUT3_WIZARDLOAD", "Edit Layout")
    btnPreset3_IS.Content = GetResValue("COPY_LAYOUT3_WIZARDLOAD", "Copy Layout")
    btnPreset3_Run.Content = GetResValue("GENERATE3_WIZARDLOAD", "Generate")

    btnPreset4_BS.Content = GetResValue("EDIT_LAYOUT4_WIZARDLOAD", "Edit Layout")
    btnPreset4_IS.Content = GetResValue("COPY_LAYOUT4_WIZARDLOAD", "Copy Layout")
    btnPreset4_Run.Content = GetResValue("GENERATE4_WIZARDLOAD", "Generate")

    btnBrowse.Content = GetResValue("BROWSE_WIZARDLOAD", "Browse")
    btnClose.Content = GetResValue("BACK_WIZARDLOAD", "Back")
  End Sub


  Private Sub btnClose_Click(sender As Object, e As RoutedEventArgs) Handles btnClose.Click
    RaiseEvent ButtonClicked("CLOSE", "")
  End Sub


  Private Sub InitMenuChild() Implements iMenuChild.InitMenuChild
  End Sub

  Public Sub New()

    ' This call is required by the designer.
    InitializeComponent()

    Try
      ' The theme is stripped only after the add-in has loaded its theme. Any failure goes to
      ' AppErrorHandler, and construction carries on, so the resource entries below are still
      ' added.
      If Globals.ThisAddIn.ThemeLoaded Then
        ' Set the default theme of this control to nothing, so it picks the theme from the ribbon
        RemoveDefaultThemeFromDictionary(Me.Resources)

        ' Do the same for the question control
        qcMain.RemoveDefaultTheme()
      End If
    Catch ex As Exception
      AppErrorHandler(ex.Message, "LoadNew")
    End Try

    ' Add any initialization after the InitializeComponent() call.

    Me.Resources.Add("Edit", modResource.GetResValue("EDIT_WIZARDLOAD", "Edit"))
    ' Resources.Add throws if the key already exists, so these four entries can be added only once
    ' for each instance.
    Me.Resources.Add("Copy", modResource.GetResValue("COPY_WIZARDLOAD", "Copy"))
    Me.Resources.Add("Delete", modResource.GetResValue("DELETE_WIZARDLOAD", "Delete"))
    Me.Resources.Add("Generate", modResource.GetResValue("GENERATE_WIZARDLOAD", "Generate"))

  End Sub

  Public Function ReturnHelpTopic() As String Implements iMenuChild.ReturnHelpTopic
    Return ""
  End Function

  ''' <summary>
  ''' These handlers have no Handles clause. Each one casts the button's direct Parent to a
  ''' StackPanel, so a button placed inside any other container makes the cast throw.
  ''' </summary>
  Private Sub btnEditLayout_Click(sender As Object, e As RoutedEventArgs)
    Dim btn = CType(sender, Button)
    Dim root = CType(btn.Parent, StackPanel)

    RaiseEvent ButtonClicked("ReportLayout", root.Tag)
  End Sub

  Private Sub btnCopyLayout_Click(sender As Object, e As RoutedEventArgs)
    Dim btn = CType(sender, Button)
    Dim root = CType(btn.Parent, StackPanel)

    RaiseEvent ButtonClicked("CopyReportLayout", root.Tag)
  End Sub

  Private Sub btnGenerateLayout_Click(sender As Object, e As RoutedEventArgs)
    Dim btn = CType(sender, Button)
    Dim root = CType(btn.Parent, StackPanel)

    RaiseEvent ButtonClicked("RunReport", root.Tag)
  End Sub

  Private Sub btnDeleteLayout_Click(sender As Object, e As RoutedEventArgs)
    ' The message shows the button's own Tag, not the parent's. The button itself is passed along,
    ' so the confirm step can read the layout from it.
    AskQuestion(String.Format(GetResValue("EVDAVIAWIZARD_WIZARDLOAD_PERMANENTLY_DELETE_LAYOUT", "Are you sure you want to permanently delete the layout '{0}' ?"), CType(sender, Control).Tag), "DeleteLayout", sender)
    Return
  End Sub

#Region "Confirm Question"

  ''' <summary>
  ''' The question's state lives in two Tag properties until an answer clears it. Asking a second
  ''' question before answering would overwrite the first one's state.
  ''' </summary>
  Private Sub AskQuestion(Question As String, AnsweredTag As String, ObjectTag As Object)
    qcMain.AskQuestion(Question)

    qcMain.IsHitTestVisible = True
    qcMain.Tag = AnsweredTag
    gridLoad.Tag = ObjectTag
    rectBlockerMessage.Visibility = Windows.Visibility.Visible

    ' Perform animations
    Dim daShow As New DoubleAnimation(1, TimeSpan.FromSeconds(1))
    ' The question fades in to full opacity over one second, and the blocker rectangle becomes
    ' visible at the same moment.
    qcMain.BeginAnimation(UIElement.OpacityProperty, daShow)
  End Sub

  Private Sub HideQuestion()
    ' Perform animations
    Dim daShow As New DoubleAnimation(0, TimeSpan.FromSeconds(0.2))
    qcMain.BeginAnimation(UIElement.OpacityProperty, daShow)

    ' Hit testing turns off at once, while the fade-out still takes 0.2 seconds to finish.
    qcMain.IsHitTestVisible = False

    rectBlockerMessage.Visibility = Windows.Visibility.Collapsed
  End Sub

  Private Sub qcMain_NoClick() Handles qcMain.NoClick
    HideQuestion()

    QuestionDenied()
  End Sub

  ''' <summary>
  ''' The overlay is hidden before the action runs, so the delete happens with the question already
  ''' dismissed.
  ''' </summary>
  Private Sub qcMain_YesClick() Handles qcMain.YesClick
    HideQuestion()

    QuestionConfirmed()
  End Sub

  Private Sub QuestionConfirmed()
    Dim AnsweredTag As String
    Dim ObjectTag As Object
    AnsweredTag = CType(qcMain.Tag, String)
    ObjectTag = gridLoad.Tag

    ' Both tags are cleared before the delete runs, so a later question starts without leftover
    ' state even if the delete throws.
    qcMain.Tag = ""
    gridLoad.Tag = Nothing

    If AnsweredTag = "DeleteLayout" Then
      ' The layout to delete comes from the control's ContentTwoProperty value, not from the Tag
      ' shown in the message. The ribbon menus are refreshed only after the delete call returns.
      DataSource.DeleteLayout(CStr(CType(ObjectTag, Control).GetValue(ToggleButtonExtra.ContentTwoProperty)))

      UpdateRibbonMenus()
    End If
  End Sub

  ''' <summary>
  ''' Denying the question only clears the stored state and does nothing else.
  ''' </summary>
  Private Sub QuestionDenied()
    qcMain.Tag = ""
    gridLoad.Tag = Nothing
  End Sub

#End Region

End Class
