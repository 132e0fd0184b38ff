' Embeds the join editing form in a host form's edit frame and relays its results back to the
' host. The caller first sets ParentForm, AffectControl, ConnString, SQLStandard and the other
' public settings, then calls LaunchHook. LaunchHook either restores a saved join from
' AffectControl.Text or starts a new one. The form then reports back through SignalChange, which
' writes the text, and SignalApply, which asks the host to save. Closing the form raises
' JoinToolClosed, and UnHook detaches everything. TranslateToSQL turns stored join text into SQL
' for a standard number without showing the form.
Imports ADODB
Imports System.Windows.Forms

Public Class CJoinTool
    Private mConnCaller As Connection
    Private mConnId As Integer
    Public ParentHWND As Integer
    Public AffectControl As Object
    Public ParentForm As Object

    Private mfrmJoin As frmJoin

    Public Event JoinToolClosed As EventHandler

    ''' <summary>
    ''' GRES is shared, so this changes resources for every user of it. The constructor replaces
    ''' GRES with a fresh object, so this must be set after construction.
    ''' </summary>
    Public WriteOnly Property ResourceCollection() As Collection
        Set(ByVal value As Collection)
            'PLGE Resources..
            GRES.ResourcesCollection = value

        End Set
    End Property

    Public ConnString As String
    Public SQLStandard As Integer
    Public ProblematicDriver As Integer
    ''' <summary>
    ''' Set True by the constructor and cleared only when LaunchHook completes without error.
    ''' </summary>
    Private mblnInitialising As Boolean

    Public WriteOnly Property IntegratedDBConnection() As Object
        Set(ByVal value As Object)
            ' LaunchHook passes this to the form only when it has been set, and only after
            ' Initiate has run with ConnString.
            mobjIntegratedDBConnection = value
        End Set
    End Property

    Private mobjIntegratedDBConnection As Connection
    Public ReadOnly Property DLLVersion() As String
        Get
            Return CStr(My.Application.Info.Version.Major) & "." & CStr(My.Application.Info.Version.Minor) & "." & _
                CStr(My.Application.Info.Version.Revision)

        End Get
    End Property


    ' The InstallPath property provides the
    ' path where the GalvaLio dll is installed
    ' to other applications using GalvaLio.dll
    ' as a plugin

    Public ReadOnly Property InstallPath() As String
        Get
            Return WrapPath(My.Application.Info.DirectoryPath)
        End Get
    End Property

    Public ReadOnly Property Initialising() As Boolean
        Get
            Return mblnInitialising
        End Get
    End Property

    Private InstanceID

    Public ReadOnly Property MyConnection() As Connection
        Get
            Return mConnCaller
        End Get
    End Property

    Public ReadOnly Property ConnectionID() As Integer
        Get
            Return mConnId
        End Get
    End Property

    Public WriteOnly Property UseInvertedCommas() As Boolean
        Set(ByVal value As Boolean)
            gblnUSeInvertedCommas = value
        End Set
    End Property

    ''' <summary>
    ''' ParentForm is late-bound and must expose HookedPropertyObject, fraEdit and SaveIfRequired,
    ''' and AffectControl must expose Text.
    ''' </summary>
    Public Sub LaunchHook()


        On Error GoTo ErrorHandler
        mfrmJoin = New frmJoin

        AddHandler mfrmJoin.FormClosed, AddressOf mfrmJoin_FormClosed

        mfrmJoin.LoadColours()
        mfrmJoin.LoadResources()

        mfrmJoin.ParentObject = Me
        ' A form must stop being top-level before it can be added to another control's Controls
        ' collection.
        mfrmJoin.TopLevel = False
        mfrmJoin.Dock = DockStyle.Fill
        mfrmJoin.Visible = True
        mfrmJoin.ControlBox = True
        mfrmJoin.MinimizeBox = False
        mfrmJoin.MaximizeBox = False

        ParentForm.HookedPropertyObject = Me
        ParentForm.fraEdit.Controls.Add(mfrmJoin)

        mfrmJoin.BringToFront()
        mfrmJoin.Initiate(ConnString)
        If Not mobjIntegratedDBConnection Is Nothing Then
            mfrmJoin.InitiateWithIntegratedDBConnection(mobjIntegratedDBConnection)
        End If

        mfrmJoin.SQLStyle = SQLStandard
        mfrmJoin.ProblematicDriver = Me.ProblematicDriver

        ' The ":<:>:" marker means the text holds a saved join to restore. Empty or plain text
        ' makes InStr return 0, so a new join starts by opening the add-table step.
        If InStr(AffectControl.Text, ":<:>:") <> 0 Then
            mfrmJoin.DePersist(AffectControl.Text)
            mfrmJoin.Show()
        Else
            mfrmJoin.Show()
            mfrmJoin.cmdAddTable_Click(Nothing, New EventArgs)
        End If
        mblnInitialising = False
        Exit Sub
ErrorHandler:
    ' The error details are captured before the cleanup calls so those calls cannot overwrite
    ' them. The half-built form is then closed and PopError is called with eRaiseAndClear.
    PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
        mfrmJoin.ParentObject = Nothing
        mfrmJoin.Close()
        mfrmJoin = Nothing
    PopError(CError.RaiseActions.eRaiseAndClear)

    End Sub

    Private Sub mfrmJoin_FormClosed(sender As Object, e As FormClosedEventArgs)
        ' The handler detaches itself so the closed form keeps no reference to this tool, then
        ' raises JoinToolClosed with the tool as sender.
        RemoveHandler DirectCast(sender, frmJoin).FormClosed, AddressOf mfrmJoin_FormClosed
        RaiseEvent JoinToolClosed(Me, EventArgs.Empty)

    End Sub


    Public Sub UnHook()
        ' Resume Next lets each step run even when ParentForm is already Nothing. IsClosed
        ' prevents closing the form twice.
        On Error Resume Next
        ParentForm.HookedPropertyObject = Nothing
        ParentForm = Nothing
        AffectControl = Nothing
        If mfrmJoin IsNot Nothing Then
            If mfrmJoin.IsClosed = False Then
                mfrmJoin.Close()
            End If
        End If
        mfrmJoin = Nothing
    End Sub

    Public Sub SignalChange(ByRef Data As Object)
        ' LaunchHook reads this same text back the next time it is called.
        AffectControl.Text = Data
    End Sub

    Public Sub SignalApply(Optional ByVal Prompt As Boolean = True)
        ' Does nothing after UnHook, because UnHook clears ParentForm.
        If ParentForm IsNot Nothing Then
            ParentForm.SaveIfRequired(Prompt)
        End If
    End Sub

    Private Sub Class_Initialize_Renamed()
        mblnInitialising = True
        ProblematicDriver = 0
        GRES = New CResxGALVALIO
    End Sub

    Public Sub New()
        MyBase.New()
        ' Every instance gets a fresh GUID string. Class_Initialize_Renamed then sets Initialising
        ' to True, sets ProblematicDriver to 0 and replaces the shared GRES.
        InstanceID = System.Guid.NewGuid().ToString()
        Class_Initialize_Renamed()
    End Sub

    '-------------------------------------------------------------------------------
    '   METHOD:      TranslateToSQL()
    '   ARGUMENTS:   JoinInfo <String> - The join info.
    '                SQLMode <Integer> - the SQL standard to be used
    '                                    as decided by the caller, can differ from
    '                                    internal joins
    '
    '   DESCRIPTION: For translating pseudo join info to a
    '                pure SQL statement.
    '-------------------------------------------------------------------------------
    '
    Public Function TranslateToSQL(ByVal JoinInfo As String, ByVal SQLMode As Integer) As String
        Dim objTrans As _IJoinSyntax
        objTrans = GetSQLInterpreter(SQLMode)
        TranslateToSQL = objTrans.GenerateSQL(JoinInfo)

    End Function

    ''' <summary>
    ''' Maps 0, 2 and 3 to CJoinStyle1; 1, 5, 6 and 7 to CJoinStyle2; 4 to CJoinStyle3; and 8 to
    ''' CJoinStyleEscape. Each object is stamped with the requested ID, so one class can vary its
    ''' output by standard. For example, TranslateToSQL(info, 5) uses CJoinStyle2 with SQLStandardID
    ''' 5.
    ''' </summary>
    Private Function GetSQLInterpreter(ByVal SQLOption As Integer) As _IJoinSyntax
        Dim objItpr As _IJoinSyntax
        Select Case SQLOption
            Case 0
                objItpr = New CJoinStyle1
                objItpr.SQLStandardID = 0
            Case 1
                objItpr = New CJoinStyle2
                objItpr.SQLStandardID = 1
            Case 2
                objItpr = New CJoinStyle1
                objItpr.SQLStandardID = 2
            Case 3
                objItpr = New CJoinStyle1
                objItpr.SQLStandardID = 3
            Case 4
                objItpr = New CJoinStyle3
                objItpr.SQLStandardID = 4
            Case 5
                objItpr = New CJoinStyle2
                objItpr.SQLStandardID = 5
            Case 6 'MSAccessODBC
                objItpr = New CJoinStyle2
                objItpr.SQLStandardID = 6
            Case 7 'MSAccessJET (CSIL-946)
                objItpr = New CJoinStyle2
                objItpr.SQLStandardID = 7
            Case 8
                objItpr = New CJoinStyleEscape
                objItpr.SQLStandardID = 8
            Case Else
                Err.Raise(vbObjectError, , "Unsupported SQL Standard requested.")
        End Select
        GetSQLInterpreter = objItpr
        objItpr = Nothing
    End Function

    Public Sub SignalResize()
        ' It seems that forever a Dumb compare fuction takes 
        ' place, where the position of a window handle, is compared
        ' to the current position of the window handle. If it is determined
        ' to be different a WM_MOVE or a WM_SIZE message is issued. 
        ' When this happens the within SI Windows forms are resized
        ' etc thus causing strange behaviour!
        On Error Resume Next
        ' Toggling WindowState makes the embedded form recompute its size against its container.
        ' Errors are ignored, for example when LaunchHook has not run yet.
        mfrmJoin.WindowState = FormWindowState.Minimized
        mfrmJoin.WindowState = FormWindowState.Maximized
    End Sub


    Private Sub Class_Terminate_Renamed()
    End Sub


End Class
