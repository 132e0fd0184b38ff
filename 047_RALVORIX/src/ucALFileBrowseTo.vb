''' <summary>
''' Caption, a file path text box and a browse button that fills it from the file dialog.
''' </summary>
Public Class ucALFileBrowseTo
    Inherits ucInheritableSelectControl

    Private mstrFilter As String = ""
    Private mstrInitialDir As String = ""
    Private mstrDialogTitle As String = ""

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal Caption As String)
        MyBase.New(Caption)
    End Sub
    Public Sub New(ByVal Caption As String, ByVal Value As String)
        MyBase.New(Caption, Value)
    End Sub

    Public Property Filter() As String
        Get
            Return mstrFilter
        End Get
        Set(ByVal Value As String)
            mstrFilter = Value
        End Set
    End Property

    Public Property InitialDir() As String
        Get
            Return mstrInitialDir
        End Get
        Set(ByVal Value As String)
            mstrInitialDir = Value
        End Set
    End Property

    Public Overrides Property SelectMessage() As String
        Get
            Return mstrDialogTitle
        End Get
        Set(ByVal Value As String)
            mstrDialogTitle = Value
        End Set
    End Property

    ''' <summary>
    ''' A cancelled dialog leaves the previous path.
    ''' </summary>
    Public Overrides Sub SelectData()
        Dim varRval As Object = modCommonDialog.GetFileName(mstrFilter, mstrInitialDir, mstrDialogTitle)
        If Not IsNothing(varRval) Then MyBase.TextBox1.Text = CStr(varRval)
    End Sub

    Protected Overrides ReadOnly Property Selectable() As Boolean
        Get
            Return True
        End Get
    End Property
End Class
