Imports System.Drawing
Imports Evdavia.NET.WinUI

<Serializable()> Friend Class SplashScreen : Inherits MarshalByRefObject : Implements Interfaces.ISplashScreen
    Private mobjSplash As Evdavia.NET.WinUI.Splash
    Private mimgSplash As System.Drawing.Image
    Private mcolorStatus As System.Drawing.Color
    Public Sub Show() Implements Interfaces.ISplashScreen.Show
        ' Each call builds a new Splash from the stored image and copies the current StatusColor
        ' into it, so changing StatusColor afterwards only affects a splash created by a later
        ' Show.
        mobjSplash = New Splash(mimgSplash)
        mobjSplash.StatusColor = Me.StatusColor
        mobjSplash.Start()
    End Sub
    Public Sub Close() Implements Interfaces.ISplashScreen.Close
        If mobjSplash IsNot Nothing Then
            mobjSplash.Close()
            ' Clearing the reference makes repeated Close calls do nothing and lets a later Status
            ' call open a fresh splash.
            mobjSplash = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Display a status message on the splash screen
    ''' </summary>
    ''' <param name="Value">The text for the status message.</param>
    Public Sub Status(Value As String) Implements Interfaces.ISplashScreen.Status
        ' The splash is created on first use, so callers can send status text without calling Show
        ' first.
        If mobjSplash Is Nothing Then Show()
        mobjSplash.SetStatus(Value)
    End Sub
    Public Sub New(SplashImage As Image)
        mimgSplash = SplashImage
        ' Black is the status color when none is given.
        mcolorStatus = System.Drawing.Color.Black
    End Sub
    Public Sub New(SplashImage As Image, SplashStatusColor As System.Drawing.Color)
        mimgSplash = SplashImage
        mcolorStatus = SplashStatusColor
    End Sub
    Public Property StatusColor As System.Drawing.Color Implements Interfaces.ISplashScreen.StatusColor
        Get
            Return mcolorStatus
        End Get
        Set(value As System.Drawing.Color)
            mcolorStatus = value
        End Set
    End Property
End Class
