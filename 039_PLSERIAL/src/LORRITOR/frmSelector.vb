Imports Microsoft.VisualBasic.Compatibility

Namespace LORRITOR
Friend Class frmSelector

    ''' <summary>
    ''' This holds the entity name that is inserted into the MAKE_SELECTION message when OK is
    ''' pressed with nothing selected.
    ''' </summary>
    Private mstrEntity As String
    ''' <summary>
    ''' BuildList sets this flag. It chooses whether SelectedID comes from the data kept in
    ''' lstSelect.Tag or from the visible item text.
    ''' </summary>
    Private blnUseItemDataKey As Boolean	'10-mar-2002
    ''' <summary>
    ''' The caller reads SelectedID, SelectedDesc and Cancelled after the form hides itself.
    ''' </summary>
    Public SelectedID As Object 'id value that was selected by the user
    Public SelectedDesc As Object 'key value that was selected by the user
    Public Cancelled As Boolean

    Public WriteOnly Property Entity() As String
        Set(ByVal Value As String)
            mstrEntity = Value
        End Set
    End Property

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        'Called by: user event

        On Error GoTo hErr
        ' Cancelling clears both results, so the caller must check Cancelled rather than rely on
        ' the previous values.
        SelectedID = Nothing
        SelectedDesc = Nothing
        Cancelled = True

        Me.Hide()
nextItem:
        ShowReady(Me)
        Exit Sub
hErr:
        ShowReady(Me)
        ' If the user answers Retry, Resume re-runs the statement that raised the error.
        If CommonEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext, True) = MsgBoxResult.Retry Then
            Resume
            ShowBusy(Me)
        End If
    End Sub

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        'Called by: user event

        On Error GoTo hErr
        Dim CModLet As CModule
        Cancelled = False
        ' With no selection, the form stays open after the message and Cancelled is left False.
        If lstSelect.SelectedIndex = -1 Then
            CModLet = GLOB.AXLentAdmin
            MsgBox(CModLet.GetMessage("MAKE_SELECTION", mstrEntity), MsgBoxStyle.Information, CModLet.GetLabel("SELECT_ITEM"))
            CModLet = Nothing
        Else
            If blnUseItemDataKey Then
                ' Tag is read as a two-dimensional array. The value comes from the second index of
                ' the first dimension at the column equal to the selected list index; for example,
                ' with LBound 0 and index 3, that is Tag(1, 3). A Null value becomes "[Null]".
                SelectedID = MapNull(Me.lstSelect.Tag(LBound(CType(Me.lstSelect.Tag, System.Array)) + 1, Me.lstSelect.SelectedIndex), "[Null]")
            Else
                SelectedID = VB6.GetItemString(lstSelect, lstSelect.SelectedIndex)
            End If
            ' The description is always the visible list text, whichever source supplied
            ' SelectedID.
            SelectedDesc = VB6.GetItemString(lstSelect, lstSelect.SelectedIndex)
            Me.Hide()
        End If
nextItem:
        ShowReady(Me)
        Exit Sub
hErr:
        ShowReady(Me)
        If CommonEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext, True) = MsgBoxResult.Retry Then
            Resume
            ShowBusy(Me)
        End If
    End Sub
    ''' <summary>
    ''' This must be called before the form is shown. The raw Data is kept in Tag so that
    ''' cmdOk_Click can look up IDs by list index.
    ''' </summary>
    Public Sub BuildList(ByVal Data As Object, Optional ByVal UseItemData As Boolean = False)
        PopulatSimpleList(lstSelect, Data, UseItemData)
        lstSelect.Tag = Data
        blnUseItemDataKey = UseItemData	'10-mar-2002
    End Sub
    Private Sub Form_Initialize()
        'Called by: frmSelector.New

    End Sub
    Private Sub frmSelector_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' A double-click goes through the same validation and result-setting path as pressing OK.
    ''' </summary>
    Private Sub lstSelect_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstSelect.DoubleClick
        'Called by: user event
        Call cmdOk_Click(Me.cmdOk, New System.EventArgs())
    End Sub
    Private Sub frmSelector_KeyDown(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles MyBase.KeyDown
        'Called by: user event
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Integer-dividing KeyData by &H10000 moves the modifier flags into the low bits: Shift
        ' (&H10000) gives 1, Control (&H20000) gives 2 and Alt (&H40000) gives 4.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        On Error GoTo bye
        Exit Sub
bye:
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Error Occurred")
        Return
    End Sub
End Class
End Namespace
