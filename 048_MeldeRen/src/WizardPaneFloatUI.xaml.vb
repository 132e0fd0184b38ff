' Floating status pane for layout generation: it applies the loaded theme, plays an intro
' storyboard and raises IntroShown when that finishes, then animates a "generating" message until
' ShowReportComplete swaps in the success text. StartAnimateLoadingText must run before
' StopAnimateLoadingText or ShowReportComplete, because the timer only exists after it. The OK
' button hides the hosting task pane.
Imports System.IO
Imports System.Windows
Imports System.Windows.Media.Animation
Imports System.Windows.Controls
Imports System.Windows.Media.Imaging
Imports System.Windows.Threading


Partial Public Class WizardPaneFloatUI
    Inherits UserControl


    Public Sub New()
        InitializeComponent()


        If Globals.ThisAddIn.ThemeLoaded = True Then
            LoadTheme(Me)
            SetLogoFromNewTheme()
        End If
    End Sub


    Public Sub SetLogoFromNewTheme()
        ' A custom logo is loaded only when the theme hides the default logo. If the file is
        ' missing, the image is left unchanged.
        If CType(FindResource("GenerateCompleteEvdaviaLogoVisibility"), Visibility).ToString <> "Visible" Then
            Dim fileName As String = FindResource("GenerateCompleteImageFileName").ToString()
            ' The file name is appended directly, so the base path must already end with a
            ' separator.
            Dim path As String = Globals.ThisAddIn.ThemeBasePath & fileName
            If File.Exists(path) Then
                Dim uriSource As Uri = New Uri(path)
                Me.imageDynamic.Source = New BitmapImage(uriSource)
                Me.imageDynamic.UpdateLayout()
            End If
        End If
    End Sub

    Dim textBlockBaseValue As String = GetResValue("LAYOUT_GENERATING_WIZARDPANEFLOATUI", "Your Layout is Generating")
    Dim textBlockAnimateInterval As Double = 0.5
    Dim gDTTextAnimator As DispatcherTimer
    ''' <summary>
    ''' The delegate is kept in a field so RemoveHandler matches the instance that was added.
    ''' </summary>
    Dim introCompletedHandler As EventHandler = AddressOf IntroPane_Completed

    Public Sub StartAnimateLoadingText()
        ' Each call creates a new timer that starts at phase 1.
        gDTTextAnimator = New DispatcherTimer()
        AddHandler gDTTextAnimator.Tick, AddressOf gDTTextAnimator_Tick
        gDTTextAnimator.Interval = TimeSpan.FromSeconds(textBlockAnimateInterval)
        gDTTextAnimator.Tag = 1
        gDTTextAnimator.Start()
    End Sub

    Public Sub StopAnimateLoadingText()
        gDTTextAnimator.Stop()
    End Sub

    Public Sub ShowReportComplete()
        StopAnimateLoadingText()
        Me.textBlock.Text = GetResValue("LAYOUT_GENERATED_SUCCESSFULLY_WIZARDPANEFLOATUI_SHOWREPORTCOMPLETE", "Layout Generated Successfully.")
    End Sub

    ''' <summary>
    ''' Tag holds the phase from 1 to 4, giving no dots, then ".", "..", "..."; at 0.5 s per tick
    ''' one cycle takes 2 s.
    ''' </summary>
    Private Sub gDTTextAnimator_Tick()

        Dim strDots As String = ""
        Dim startingNumberOfDots As Integer = CInt(gDTTextAnimator.Tag)
        Select Case CInt(gDTTextAnimator.Tag)
            Case 2
                strDots = "."
            Case 3
                strDots = ".."
            Case 1
            Case Else
                strDots = "..."
        End Select

        Me.textBlock.Text = textBlockBaseValue & strDots

        startingNumberOfDots += 1
        ' After phase 4 it wraps to 1, e.g. 4 becomes 5, which is reset to 1.
        If startingNumberOfDots > 4 Then startingNumberOfDots = 1
        gDTTextAnimator.Tag = startingNumberOfDots


    End Sub

#Region "Pane Intro"

    Private Sub WizardPaneFloatUI_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Try
            ' Failures are reported, and the button caption is still set.
            Me.RunIntroPane()
        Catch ex As Exception
            AppErrorHandler(ex.Message, "RunIntroPane")
        End Try
        btnOK.Content = GetResValue("OK_WIZARDPANEFLOATUI", "OK")
    End Sub

    Private Sub RunIntroPane()
        Dim story As Storyboard = CType(Resources("IntroPane"), Storyboard)
        ' Removing before adding keeps a second Loaded from attaching the handler twice.
        RemoveHandler story.Completed, introCompletedHandler
        AddHandler story.Completed, introCompletedHandler
        story.Begin(Me)
    End Sub

    Public Event IntroShown(ByVal sender As Object, ByVal e As EventArgs)
    Private Sub IntroPane_Completed()
        RaiseEvent IntroShown(Me, New EventArgs)
    End Sub

    Private Sub HideTaskPane()
        Dim TaskPaneText As String = "Evdavia Excel Genie"
        If Globals.ThisAddIn.ThemeLoaded = True Then
            TaskPaneText = GetThemedHeadingText()
        End If
        ' Only the first pane whose title matches the themed heading, the default title or "Pastel
        ' Wizard" is hidden.
        For Each cTaskPane As Microsoft.Office.Tools.CustomTaskPane In Globals.ThisAddIn.CustomTaskPanes
            If cTaskPane.Title = TaskPaneText Or cTaskPane.Title = "Pastel Wizard" Then
                cTaskPane.Visible = False
                Exit For
            End If
        Next
    End Sub

    Private Sub btnOK_Click(sender As Object, e As RoutedEventArgs) Handles btnOK.Click
        Try
            HideTaskPane()
        Catch ex As Exception
            AppErrorHandler(ex.Message, "HideTaskPane")
        End Try
    End Sub
#End Region

End Class
