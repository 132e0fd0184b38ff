' Select control for choosing a folder: a read-only text box sits beside the inherited button, and
' SelectData calls modCommonDialog.GetUserSelectPath with the stored initial folder, title,
' new-folder and UNC settings. A returned folder replaces the text. When the call returns Nothing,
' the text is cleared only if empty paths are allowed; otherwise the previous value stays.
Imports GarvoFen
Public Class ucALPathBrowseTo
    Inherits ucInheritableSelectControl

#Region "Property Declarations"
    Private mstrInitialDir As String
    Private mstrDialogTitle As String
    Private mblnShowNewFolderButton As Boolean
    Private mblnMapToUNC As Boolean
    Private mblnAllowEmptyPath As Boolean
#End Region
    Public Sub New()
        MyBase.New()
        ' Button1.Right minus Button1.Width is the button's left edge, so the text box width stops
        ' 5 pixels short of the button. For example, a button at Left 200 with Width 25 gives
        ' Right 225 and a text box width of 195.
        Me.TextBox1.Width = Me.Button1.Right - Me.Button1.Width - 5
        mstrInitialDir = ""
        mstrDialogTitle = "Select Folder"
        mblnShowNewFolderButton = False
        mblnMapToUNC = False
        mblnAllowEmptyPath = False
        Me.Caption = ""
        ' Read-only so that the path changes only through SelectData.
        Me.TextBox1.ReadOnly = True
        Me.SelectMessage = "Select Folder"
    End Sub
    ''' <summary>
    ''' Unlike the parameterless constructor, this one leaves SelectMessage unset.
    ''' </summary>
    Public Sub New(ByVal InitialDir As String, Optional ByVal DialogTitle As String = "Select Folder", Optional ByVal ShowNewFolderButton As Boolean = False, Optional ByVal MapToUNC As Boolean = False, Optional ByVal AllowEmptyPath As Boolean = False, Optional ByVal ControlCaption As String = "")
        MyBase.New()
        Me.TextBox1.Width = Me.Button1.Right - Me.Button1.Width - 5
        mstrInitialDir = InitialDir
        mstrDialogTitle = DialogTitle
        mblnShowNewFolderButton = ShowNewFolderButton
        mblnMapToUNC = MapToUNC
        mblnAllowEmptyPath = AllowEmptyPath
        Me.Caption = ControlCaption
        Me.TextBox1.ReadOnly = True
    End Sub
#Region "Inherited Properties"
    ''' <summary>
    ''' Backing field for the overridden SelectMessage.
    ''' </summary>
    Private mstrSelectMessage As String
    Public Overrides Property SelectMessage As String
        Get
            Return mstrSelectMessage
        End Get
        Set(ByVal value As String)
            mstrSelectMessage = value
        End Set
    End Property
#End Region
#Region "Inherited Methods"
    Public Overrides Sub SelectData()
        ' Left untyped so it can hold Nothing when no folder comes back.
        Dim vstrFolder
        vstrFolder = modCommonDialog.GetUserSelectPath(mstrInitialDir, mstrDialogTitle, mblnShowNewFolderButton, mblnMapToUNC)
        If Not IsNothing(vstrFolder) Then
            vstrFolder = CStr(vstrFolder)
            MyBase.TextBox1.Text = vstrFolder
        Else
            If mblnAllowEmptyPath Then
                MyBase.TextBox1.Text = ""
            End If
        End If
    End Sub
#End Region
#Region "Inherited ReadOnly Properties"
    Protected Overrides ReadOnly Property Selectable() As Boolean
        Get
            Return True
        End Get
    End Property
#End Region
#Region "Implemented Properties"
    ''' <summary>
    ''' A new value takes effect the next time SelectData opens the dialog.
    ''' </summary>
    Public Property InitialDir() As String
        Get
            Return mstrInitialDir
        End Get
        Set(ByVal Value As String)
            mstrInitialDir = Value
        End Set
    End Property
#End Region
End Class
