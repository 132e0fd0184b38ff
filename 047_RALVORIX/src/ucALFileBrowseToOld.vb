''' <summary>
''' A file path text box, a browse button that fills it from GetFileName, and an optional caption
''' label above them.
''' </summary>
Public Class ucALFileBrowseToOld

    Public Event Changed()
    Private mblnMyDataChanged As Boolean
    Private mblnCheckFileExists As Boolean
    Private mblnCheckPathExists As Boolean
    Private mstrFilter As String
    Private mstrInitialDir As String
    Private mstrDialogTitle As String
    Private mstrDefaultExt As String
    Private mstrDefaultFileName As String
    Private mblnMapToUNC As Boolean
    Private mblnAbsolutePathing As Boolean
    Private mblnAllowEmptyPath As Boolean
    Private mblnAllowChangeDirectory As Boolean
    Private mstrControlCaption As String

    Public Sub New()
        MyBase.New()

        'InitializeComponent is defined in ucALFileBrowseToOld.Designer.vb.
        ' Add any initialization after the InitializeComponent() call.
        InitializeComponent()

        'Set the width of the textbox
        Me.TextBox1.Width = Me.Button1.Right - Me.Button1.Width - 5

        'Setup the defaults that are passed into the common dialog and also set the MustExist flags
        mblnCheckFileExists = True
        mblnCheckPathExists = True
        'Setup the default filter
        mstrFilter = ""
        'Setup the default initial directory
        mstrInitialDir = ""
        'Setup the default dialog title
        mstrDialogTitle = ""
        'Setup the default default Extension
        mstrDefaultExt = ""
        'Setup the default default file name
        mstrDefaultFileName = ""
        'Set the MapToUNC flag
        mblnMapToUNC = True
        'We don't want absolute pathing here
        mblnAbsolutePathing = False
        'We don't want to allow empty paths in the textbox
        mblnAllowEmptyPath = False
        'We want to be able to change directories in our common dialog
        mblnAllowChangeDirectory = True
        'Setup the default value for any caption
        Me.Caption = ""
        'Set the readonly flag on the textbox to true
        Me.TextBox1.ReadOnly = True

    End Sub

    ''' <summary>
    ''' The defaults match the parameterless constructor, and only DialogTitle must be given. These
    ''' settings are passed to GetFileName on every browse.
    ''' </summary>
    Public Sub New(ByVal DialogTitle As String, Optional ByVal Filter As String = "", Optional ByVal InitialDir As String = "", Optional ByVal DefaultExt As String = "", Optional ByVal DefaultFileName As String = "", Optional ByVal MapToUNC As Boolean = True, Optional ByVal CheckFileExists As Boolean = True, Optional ByVal CheckPathExists As Boolean = True, Optional ByVal AbsolutePathing As Boolean = False, Optional ByVal AllowEmptyPath As Boolean = False, Optional ByVal AllowChangeDirectory As Boolean = True, Optional ByVal ControlCaption As String = "")
        MyBase.New()

        'InitializeComponent is defined in ucALFileBrowseToOld.Designer.vb.
        ' Add any initialization after the InitializeComponent() call.
        InitializeComponent()

        'Set the width of the textbox
        Me.TextBox1.Width = Me.Button1.Right - Me.Button1.Width - 5

        'Setup the defaults that are passed into the common dialog and also set the MustExist flags
        mblnCheckFileExists = CheckFileExists
        mblnCheckPathExists = CheckPathExists
        'Setup the default filter
        mstrFilter = Filter
        'Setup the default initial directory
        mstrInitialDir = InitialDir
        'Setup the default dialog title
        mstrDialogTitle = DialogTitle
        'Setup the default Default Extension
        mstrDefaultExt = DefaultExt
        'Setup the default Default Filename
        mstrDefaultFileName = DefaultFileName
        'Set the MapToUNC flag
        mblnMapToUNC = MapToUNC
        'Set the AbsolutePathing flag
        mblnAbsolutePathing = AbsolutePathing
        'Allow empty paths in the textbox
        mblnAllowEmptyPath = AllowEmptyPath
        'Are we allowed to change the directoy from the common dialog
        mblnAllowChangeDirectory = AllowChangeDirectory
        'Setup the default value for any caption
        Me.Caption = ControlCaption
        'Set the readonly flag on the textbox to true
        Me.TextBox1.ReadOnly = True

    End Sub

    ''' <summary>
    ''' Setting a different text raises TextChanged, so a value set from code also marks
    ''' MyDataChanged and raises Changed.
    ''' </summary>
    Public Property MyValue() As String
        Get
            MyValue = Me.TextBox1.Text
        End Get
        Set(ByVal Value As String)
            Me.TextBox1.Text = Value
        End Set
    End Property

    Public Property MyDataChanged() As Boolean
        Get
            MyDataChanged = mblnMyDataChanged
        End Get
        Set(ByVal Value As Boolean)
            mblnMyDataChanged = Value
        End Set
    End Property

    ''' <summary>
    ''' This runs for typing, code assignments and browse results alike.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        'Textbox on your control changed so set the datachanged flag and raise an event
        MyDataChanged = True
        RaiseEvent Changed()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim varRval As Object
        Dim strStrippedFileName As String
        Dim strPath As String

        ' A Nothing result is taken as no selection.
        varRval = modCommonDialog.GetFileName(mstrFilter, mstrInitialDir, mstrDialogTitle, mstrDefaultExt, mstrDefaultFileName, mblnMapToUNC, mblnCheckFileExists, mblnCheckPathExists)
        If Not IsNothing(varRval) Then
            varRval = CStr(varRval)
            'What's the current directory?
            strStrippedFileName = StripPathFromFile(varRval)
            ' Both sides of the comparison below are upper-cased and passed through PathToUNC, so
            ' letter case is ignored. When AllowChangeDirectory is False and that check fails, the
            ' selection is dropped and the old text stays.
            strPath = StripFileFromPath(varRval)
            'Are we allowed to change the directory?
            If mblnAllowChangeDirectory = True Then
                'Yes so set the text and return
                Me.TextBox1.Text = varRval
                ' Any directory is accepted here, so the full selection is stored without
                ' comparing against mstrInitialDir.
                Exit Sub
            End If
            'Now we have to ensure that the directory changed isn't the one that has been initially specified
            If modCommonDialog.PathToUNC(UCase(strStrippedFileName)) = modCommonDialog.PathToUNC(UCase(mstrInitialDir)) Then
                'We didn't change directory - are we allowed absolute pathing?
                If mblnAbsolutePathing = True Then
                    'Yes we are - set the textbox text to just the filename
                    Me.TextBox1.Text = strPath
                    Exit Sub
                Else
                    'We are not allowed to use absolute pathing so set the text to the full directory and file
                    Me.TextBox1.Text = varRval
                    Exit Sub
                End If
            End If
        Else
            'We have no selection so should we set the textbox back to nothing?
            If mblnAllowEmptyPath = True Then
                ' When AllowEmptyPath is False, a cancelled browse keeps the previous text.
                Me.TextBox1.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Both constructors make the text box read-only, and only this property lets the user type.
    ''' </summary>
    Public WriteOnly Property Editable() As Boolean
        Set(ByVal value As Boolean)
            If Value = True Then
                Me.TextBox1.ReadOnly = False
            Else
                Me.TextBox1.ReadOnly = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting Height in ResizeSplitter can raise SizeChanged again. The second pass sets the same
    ''' height, so no further event follows.
    ''' </summary>
    Private Sub ucALFileBrowseTo_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        Me.Button1.Left = Me.Width - Me.Button1.Width
        ' The text box runs to the button's left edge less a 5 pixel gap. At width 449 with a 27
        ' pixel button, the button left is 422 and the text box width is 417.
        Me.TextBox1.Width = Me.Button1.Right - Me.Button1.Width - 5
        Me.Button1.Height = Me.TextBox1.Height
        ResizeSplitter()
    End Sub

    ''' <summary>
    ''' With Nothing, ResizeSplitter leaves visibility and layout unchanged. An empty string hides
    ''' the label.
    ''' </summary>
    Public Property Caption() As String
        Get
            Caption = mstrControlCaption
        End Get
        Set(ByVal Value As String)
            mstrControlCaption = Value
            Me.lblCaption.Text = mstrControlCaption
            ResizeSplitter()
        End Set
    End Property

    Private Sub ResizeSplitter()
        'Is there any caption being used?
        If (Me.mstrControlCaption Is Nothing) = False Then
            'There is a caption?
            If Me.mstrControlCaption.Length > 0 Then
                'We have a caption so make sure it's visible etc
                Me.lblCaption.Visible = True
                ' A 13 pixel label and a 20 pixel text box give a control height of 38, with the
                ' text box and button at top 18.
                Me.Height = Me.lblCaption.Height + Me.TextBox1.Height + 5
                Me.TextBox1.Top = Me.lblCaption.Height + 5
                Me.Button1.Top = Me.lblCaption.Height + 5
            Else
                'No caption so remove the label and position the textbox appropriately
                Me.lblCaption.Visible = False
                ' Without a caption the control shrinks to the text box height plus 5, for example
                ' 25.
                Me.Height = Me.TextBox1.Height + 5
                Me.TextBox1.Top = 0
                Me.Button1.Top = 0
            End If
        End If
    End Sub

    Private Sub ucALFileBrowseTo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
