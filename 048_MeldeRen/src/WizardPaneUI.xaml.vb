' Shows a progress pane: loading sets the button captions and plays the IntroPane storyboard,
' which raises IntroShown when it finishes. After that the caller runs StartAnimateLoadingText,
' which makes a timer add dots to the caption. ShowReportComplete then stops the timer, shows the
' success text and reveals the buttons. The Edit button opens the wizard with this pane's Tag and
' then hides the matching task panes. The What If button opens a second pane.
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Controls
Imports MeldeRen.modEnums
Imports MeldeRen.modCommon
Imports System.IO
Imports MeldeRen.modResource


Public Class WizardPaneUI
    ''' <summary>
    ''' Base caption comes from the resources, with an English fallback; each tick adds up to three
    ''' dots to it.
    ''' </summary>
    Private textBlockBaseValue As String = GetResValue("YOUR_LAYOUT_GENERATING_WIZARDPANEUI", "Your Layout is Generating")
    Private textBlockAnimateInterval As Double = 0.5
    Private gDTTextAnimator As System.Windows.Threading.DispatcherTimer
    ''' <summary>
    ''' Kept in a field so RunIntroPane can remove and re-add the same delegate instance.
    ''' </summary>
    Private introCompletedHandler As EventHandler = AddressOf IntroPane_Completed

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' The theme and custom logo are applied only when the add-in has loaded a theme.
        If Globals.ThisAddIn.ThemeLoaded = True Then
            LoadTheme(Me)
            SetLogoFromNewTheme()

        End If
    End Sub
    Event IntroShown(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Sub SetLogoFromNewTheme()
        ' A custom image replaces the logo only when the theme's logo visibility resource is not
        ' Visible. Its path is the theme base path plus the resource file name, and it loads only
        ' if that file exists.
        Dim sTextVisData As String = CType(Me.FindResource("GenerateCompleteEvdaviaLogoVisibility"), Visibility).ToString()
        If sTextVisData <> "Visible" Then
            Dim SplashImageFileName As String = Me.FindResource("GenerateCompleteImageFileName")
            Dim newImageFilePath As String = Globals.ThisAddIn.ThemeBasePath & SplashImageFileName
            If Not File.Exists(newImageFilePath) <> True Then

                Dim sourceUrl As New Uri(newImageFilePath)
                imageDynamic.Source = New System.Windows.Media.Imaging.BitmapImage(sourceUrl)
                imageDynamic.UpdateLayout()
            End If
        End If
    End Sub

    Public Sub StartAnimateLoadingText()
        gDTTextAnimator = New System.Windows.Threading.DispatcherTimer()

        AddHandler gDTTextAnimator.Tick, AddressOf gDTTextAnimator_Tick
        gDTTextAnimator.Interval = TimeSpan.FromSeconds(textBlockAnimateInterval)
        ' Tag holds the animation step, from 1 to 4.
        gDTTextAnimator.Tag = 1
        gDTTextAnimator.Start()

    End Sub

    Public Sub StopAnimateLoadingText()
        ' Relies on StartAnimateLoadingText having created the timer.
        gDTTextAnimator.Stop()
    End Sub

    Public Sub ShowReportComplete()
        StopAnimateLoadingText()
        textBlock.Text = GetResValue("LAYOUT_GENERATED_SUCCESSFULLY_WIZARDPANEUI_SHOWREPORTCOMPLETE", "Layout Generated Successfully.")
        gridButtons.Visibility = Visibility.Visible
    End Sub

    Private Sub gDTTextAnimator_Tick()
        Dim ts As String = ""
        Dim tag As Integer = CInt(gDTTextAnimator.Tag)
        ' Steps 1 to 4 add "", ".", ".." and "..." and then wrap back to 1, so at 0.5 seconds per
        ' tick the dots repeat every 2 seconds.
        Select Case CInt(gDTTextAnimator.Tag)
            Case 1
            Case 2
                ts = "."
            Case 3
                ts = ".."
            Case Else
                ts = "..."
        End Select

        textBlock.Text = textBlockBaseValue & ts

        tag += 1
        If tag > 4 Then
            tag = 1
        End If

        gDTTextAnimator.Tag = tag


    End Sub

    Private Sub WizardPaneUI_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        btnEdit.Content = GetResValue("EDIT_LAYOUT_WIZARDPANEUI", "Edit Layout")
        btnWhatIf.Content = GetResValue("WHAT_IF_WIZARDPANEUI", "What If")
        RunIntroPane()
    End Sub

    Private Sub RunIntroPane()
        Dim storyboard As System.Windows.Media.Animation.Storyboard = CType(Me.Resources("IntroPane"), System.Windows.Media.Animation.Storyboard)

        ' Removing first means repeated Loaded events never attach the handler twice, so
        ' IntroShown is raised once per run.
        RemoveHandler storyboard.Completed, introCompletedHandler
        AddHandler storyboard.Completed, introCompletedHandler
        storyboard.Begin(Me)

    End Sub

    Private Sub IntroPane_Completed()
        RaiseEvent IntroShown(Me, New System.EventArgs)

    End Sub

    Private Sub btnEdit_Click(sender As Object, e As RoutedEventArgs) Handles btnEdit.Click
        ' This pane's own Tag is passed on to the wizard.
        LaunchWizardForEdit(Me.Tag)
        HideTaskPane()
    End Sub

    Private Sub btnWhatIf_Click(sender As Object, e As RoutedEventArgs) Handles btnWhatIf.Click
        ShowTaskPaneWhatIf(500, 260, False)
    End Sub

    Private Sub HideTaskPane()
        Dim title As String = "Evdavia Excel Genie"

        If Globals.ThisAddIn.ThemeLoaded = True Then
            title = GetThemedHeadingText()
        End If

        ' Every pane whose title matches the heading or "Pastel Wizard" is hidden, so more than
        ' one pane may close.
        For Each tp As Microsoft.Office.Tools.CustomTaskPane In Globals.ThisAddIn.CustomTaskPanes
            If tp.Title = title Or
                tp.Title = "Pastel Wizard" Then

                tp.Visible = False
            End If
        Next
    End Sub

End Class
