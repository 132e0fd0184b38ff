' A WPF start-menu control that reports its three main buttons to its host by raising
' ButtonClicked with the tags "NewReport", "LoadReport" and "EXIT" and an empty second argument.
' When a theme is loaded, the constructor passes the control's resources to
' RemoveDefaultThemeFromDictionary and may swap in a theme logo. The five-argument constructor
' chains to the one-argument one and then stores flags that only the Loaded handler reads. Loaded
' picks how the menu appears: either iDiskMain runs first and its Completed event reveals the
' menu, or the flags choose a delayed, animated or instant reveal.
Imports Evdavia.NET.IO

Imports System.Windows.Controls
Imports System.Windows.Media.Animation
Public Class WizardMenu
    Implements iMenuChild

    Public Event ButtonClicked(ByVal tag As String, ByVal para1 As String) Implements iMenuChild.ButtonClicked

    'new theme stuff
    Public Event ImageSetRequired()

    ''' <summary>
    ''' These flags stay False unless the five-argument constructor sets them, and their values
    ''' decide which Loaded branch runs.
    ''' </summary>
    Dim gBlnShowDisk As Boolean
    Dim gBlnIntroMenu As Boolean
    Dim gBlnDelayMenu As Boolean
    Dim gBlnShowWoody As Boolean

    Public Sub New(ByRef myParent As WizardHome)
        ' This call is required by the designer.
        InitializeComponent()

        ' Theming errors, including a resource key that FindResource cannot find, go to
        ' AppErrorHandler and are swallowed, so the control still appears with its XAML defaults.
        Try

            If Globals.ThisAddIn.ThemeLoaded Then


                RemoveDefaultThemeFromDictionary(Me.Resources)

                Call SetLogoFromNewTheme(myParent)

            End If
        Catch ex As Exception
            AppErrorHandler(ex.Message, "MenuNew")
        End Try
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Function ReturnHelpTopic() As String Implements iMenuChild.ReturnHelpTopic
        Return ""
    End Function

    Private Sub SetTestImage()

        Dim myUriTest As New Uri("C:\SOURCESAFE\EvdaviaWizard\bin\Debug\Splash2006.bmp")

        Dim myBitmapTest As New System.Windows.Media.Imaging.BitmapImage()

        myBitmapTest.BeginInit()
        myBitmapTest.UriSource = myUriTest

        myBitmapTest.CacheOption = System.Windows.Media.Imaging.BitmapCacheOption.OnLoad


        myBitmapTest.EndInit()
        Dim h1 As Int32 = myBitmapTest.PixelHeight


    End Sub

    ''' <summary>
    ''' Runs only when the MainMenuEvdaviaLogoVisibility resource is not "Visible". The file name is
    ''' appended to ThemeBasePath with no separator added, so a base of "Themes\" and a name of
    ''' "logo.png" give "Themes\logo.png". If no file exists there, the image keeps its XAML source.
    ''' </summary>
    Sub SetLogoFromNewTheme(ByRef myParent As WizardHome)


        'If resources have not come from theme deal with legacy item of Main Menu logo

        If myParent.FindResource("MainMenuEvdaviaLogoVisibility").ToString <> "Visible" Then
            Dim strDefaultImage As String
            strDefaultImage = myParent.FindResource("MainMenuImageFileName")


            Dim LogotoLoad As String = Globals.ThisAddIn.ThemeBasePath & strDefaultImage

            'check it exists
            If System.IO.File.Exists(LogotoLoad) Then


                ' Uri needs an absolute path here, so a relative ThemeBasePath makes this line
                ' throw into the constructor's Catch.
                Dim myUri As New Uri(LogotoLoad)
                Dim myBitmap As New System.Windows.Media.Imaging.BitmapImage(myUri)

                imageDynamic.Source = myBitmap
                imageDynamic.UpdateLayout()

            End If
        End If

    End Sub

    Public Sub New(ByRef myParent As WizardHome, ByVal ShowDisk As Boolean, Optional ByVal IntroMenu As Boolean = True, Optional ByVal DelayMenu As Boolean = False, Optional ByVal ShowWoody As Boolean = False)
        ' Chaining first runs InitializeComponent and the theme setup. Storing the flags
        ' afterwards works because nothing reads them before Loaded.
        Me.New(myParent)
        gBlnShowDisk = ShowDisk
        gBlnIntroMenu = IntroMenu
        gBlnDelayMenu = DelayMenu
        gBlnShowWoody = ShowWoody
    End Sub
    Private Sub WizardMenu_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded

        btnSkip.Content = GetResValue("SKIP_WIZARDMENU", "Skip")
        btnSkipAlways.Content = GetResValue("SKIP_ALWAYS_WIZARDMENU", "Skip Always")
        btnOne.Content = GetResValue("NEW_LAYOUT_WIZARDMENU", "New Layout")
        btnTwo.Content = GetResValue("LOAD_LAYOUT_WIZARDMENU", "Load Layout")
        btnThree.Content = GetResValue("EXIT_WIZARDMENU", "Exit")

        Try
            ' MakeWoody hides imgWizard and shows imgWoody by setting their opacities to 0 and 1.
            If gBlnShowWoody Then
                Me.imgWizardControl.MakeWoody()
            End If

            ' Tag is an Object, and under VB comparison an unset Tag (Nothing) also equals "", so
            ' an untagged menu takes this disk path.
            If Me.Tag = "" Then
                Call HideMenu()

                ' The menu is hidden before the disk starts; iDiskMain_Completed shows it later.
                Call Me.iDiskMain.ShowDisk()
            Else
                ' For example, New(parent) alone leaves all flags False, so the disk is hidden, no
                ' delay or intro applies, and Menu becomes visible at once without a storyboard.
                If Not gBlnShowDisk Then
                    Me.iDiskMain.Visibility = Windows.Visibility.Hidden
                End If


                ' DelayMenu wins over IntroMenu when both are True.
                If gBlnDelayMenu Then
                    Call Me.ShowMenuDelayed()
                ElseIf Not gBlnIntroMenu Then
                    Me.Menu.Visibility = Windows.Visibility.Visible
                Else
                    Call Me.ShowMenu()
                End If
            End If

        Catch ex As Exception
            AppErrorHandler(ex.Message, "MenuLoad")
        End Try

    End Sub
    Private Sub iDiskMain_Completed() Handles iDiskMain.Completed
        Call ShowMenu()
    End Sub

    Private Sub HideMenu()
        ' Each storyboard is looked up by key from this control upward, and Begin(Me) animates
        ' elements named inside this control.
        Dim myStoryBoard As Storyboard = Me.FindResource("HideMenu")
        myStoryBoard.Begin(Me)
    End Sub
    Private Sub ShowMenu()
        Dim myStoryBoard As Storyboard = Me.FindResource("ShowMenu")
        myStoryBoard.Begin(Me)
    End Sub
    Private Sub ShowMenuDelayed()
        Dim myStoryBoard As Storyboard = Me.FindResource("ShowMenuDelay")
        myStoryBoard.Begin(Me)
    End Sub

    Private Sub btnOne_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnOne.Click

        RaiseEvent ButtonClicked("NewReport", "")

    End Sub


    Private Sub btnTwo_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnTwo.Click

        RaiseEvent ButtonClicked("LoadReport", "")

    End Sub

    Private Sub btnThree_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnThree.Click

        RaiseEvent ButtonClicked("EXIT", "")

    End Sub

    Private Sub InitMenuChild() Implements iMenuChild.InitMenuChild

    End Sub
End Class
