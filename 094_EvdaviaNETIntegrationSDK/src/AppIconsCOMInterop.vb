Imports Evdavia.NET.Integration.Interfaces

''' <summary>
''' The white-labelling icons of the loaded integrator as OLE pictures (IPictureDisp) for COM callers.
''' An icon the integrator does not give is Nothing.
''' </summary>
<Serializable()> Public Class AppIconsCOMInterop
    Inherits MarshalByRefObject
    Implements IAppIconsCOMInterop

    Private moParent As Integrator

    Public Sub New(ByVal Parent As Integrator)
        moParent = Parent
    End Sub

    Private Function ToPicture(ByVal Img As Image) As Object
        If Img Is Nothing Then Return Nothing
        Return PictureConverter.ToIPictureDisp(Img)
    End Function

    Public ReadOnly Property AppIcon() As Object Implements IAppIconsCOMInterop.AppIcon
        Get
            Return ToPicture(moParent.Specifics.WhiteLabelling.AppIcon)
        End Get
    End Property

    Public ReadOnly Property ReportManagerIcon() As Object Implements IAppIconsCOMInterop.ReportManagerIcon
        Get
            Return ToPicture(moParent.Specifics.WhiteLabelling.ReportManagerIcon)
        End Get
    End Property

    Public ReadOnly Property AdminToolIcon() As Object Implements IAppIconsCOMInterop.AdminToolIcon
        Get
            Return ToPicture(moParent.Specifics.WhiteLabelling.AdminToolIcon)
        End Get
    End Property

    Public ReadOnly Property OLAPIcon() As Object Implements IAppIconsCOMInterop.OLAPIcon
        Get
            Return ToPicture(moParent.Specifics.WhiteLabelling.OLAPIcon)
        End Get
    End Property

    Public ReadOnly Property ViewerIcon() As Object Implements IAppIconsCOMInterop.ViewerIcon
        Get
            Return ToPicture(moParent.Specifics.WhiteLabelling.ViewerIcon)
        End Get
    End Property

    Public ReadOnly Property ETLManagerIcon() As Object Implements IAppIconsCOMInterop.ETLManagerIcon
        Get
            Return ToPicture(moParent.Specifics.WhiteLabelling.ETLManagerIcon)
        End Get
    End Property

    Public ReadOnly Property LicenseManagerIcon() As Object Implements IAppIconsCOMInterop.LicenseManagerIcon
        Get
            Return ToPicture(moParent.Specifics.WhiteLabelling.LicenseManagerIcon)
        End Get
    End Property

    Public ReadOnly Property SecurityManagerIcon() As Object Implements IAppIconsCOMInterop.SecurityManagerIcon
        Get
            Return ToPicture(moParent.Specifics.WhiteLabelling.SecurityManagerIcon)
        End Get
    End Property

    ''' <summary>
    ''' AxHost holds the framework's Image to OLE picture conversion.
    ''' </summary>
    Private Class PictureConverter
        Inherits AxHost
        Private Sub New()
            MyBase.New("00000000-0000-0000-0000-000000000000")
        End Sub
        Friend Shared Function ToIPictureDisp(ByVal Img As Image) As Object
            Return GetIPictureDispFromPicture(Img)
        End Function
    End Class

End Class
