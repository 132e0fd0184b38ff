' A Windows Forms control that captures range addresses from Excel. While it is active, each
' selection change in the bound workbook becomes an address of the configured type and is written
' into the text box. The text box Tag keeps the plain address, read by RangeAddress, and its Text
' keeps the display form, read by RangeAddressFriendly. No capture happens until TheWorkBook is
' set, because the selection handler is wired to that workbook's events. The cmdActive button
' toggles capturing, and the Changed, Activated and DeActivated events report state to the host.
Option Explicit On
Imports Microsoft.Office.Interop
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
<ProgId("IxmerixRangeSelector_NET.IxmerixRangeSelector")> _
Partial Public Class IxmerixRangeSelector
    Inherits System.Windows.Forms.UserControl

    Public Cancelled As Boolean
    Private WithEvents moBook As Excel.Workbook
    Private mstrSheetName As String
    Public Parent_Renamed As Form
    Public ParentTextBox As System.Windows.Forms.TextBox

    Private meRangeSelectType As CRangeSelector.eRangeSelectType
    Private mblnDisplayFriendlyNames As Boolean
    ''' <summary>
    ''' Set while this control re-selects its own adjusted range, so the selection change that
    ''' Select raises is ignored rather than handled a second time.
    ''' </summary>
    Private mblnBypassExcelSelectEvent As Boolean
    Private mblnActive As Boolean
    Private mblnLocked As Boolean

    Public Event Changed(ByVal Sender As Object, ByVal e As System.EventArgs)
    Public Event Activated(ByVal Sender As Object, ByVal e As System.EventArgs)
    Public Event DeActivated(ByVal Sender As Object, ByVal e As System.EventArgs)

    Public Property Locked() As Boolean
        Get
            Return mblnLocked
        End Get
        Set(ByVal Value As Boolean)
            ' Locking makes the text box read-only for the user, but code can still write Text and
            ' Tag.
            mblnLocked = Value
            txtRange.ReadOnly = mblnLocked
        End Set
    End Property

    Public Property Active() As Boolean
        Get
            Active = mblnActive
        End Get
        Set(ByVal Value As Boolean)
            ' The field is set before either event is raised, so handlers of Activated and
            ' DeActivated already see the new Active value.
            mblnActive = Value
            If mblnActive Then
                txtRange.BackColor = System.Drawing.Color.FromArgb(0, 192, 0)
                RaiseEvent Activated(Me, Nothing)
            Else
                RaiseEvent DeActivated(Me, Nothing)
                txtRange.BackColor = System.Drawing.ColorTranslator.FromOle(&H8000000F)
            End If
        End Set
    End Property

    Public Property SelectRangeType() As CRangeSelector.eRangeSelectType
        Get
            SelectRangeType = meRangeSelectType
        End Get
        Set(ByVal Value As CRangeSelector.eRangeSelectType)
            meRangeSelectType = Value
        End Set
    End Property

    Public WriteOnly Property DisplayFriendlyNames() As Boolean
        Set(ByVal Value As Boolean)
            mblnDisplayFriendlyNames = Value
        End Set
    End Property

    Public Property TheWorkBook() As Excel.Workbook
        Get
            TheWorkBook = moBook
        End Get
        Set(ByVal Value As Excel.Workbook)
            moBook = Value
        End Set
    End Property

    Public Property WorkSheetName() As String
        Get
            WorkSheetName = mstrSheetName
        End Get
        Set(ByVal Value As String)
            mstrSheetName = Value
        End Set
    End Property

    Public Property RangeAddress() As String
        Get
            RangeAddress = CStr(txtRange.Tag)
        End Get
        Set(ByVal Value As String)
            txtRange.Tag = Value
        End Set
    End Property

    Public Property RangeAddressFriendly() As String
        Get
            RangeAddressFriendly = txtRange.Text
        End Get
        Set(ByVal Value As String)
            txtRange.Text = Value
        End Set
    End Property

    Private Sub cmdActive_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdActive.Click
        Active = Not Active
    End Sub

    Private Sub moBook_SheetSelectionChange(ByVal Sh As Object, ByVal Target As Excel.Range) Handles moBook.SheetSelectionChange
        On Error GoTo ErrorHandler

        Dim strRangeAddress As String
        Dim strRangeAddressFriendly As String
        Dim bIncludeSheetname As Boolean
        Dim oRange As Excel.Range

        ' Selections are ignored while the control is inactive or while it is re-selecting its own
        ' range.
        If mblnBypassExcelSelectEvent = False And mblnActive Then
            If mstrSheetName <> "" Then
                ' A non-empty WorkSheetName restricts capture to that sheet. Selections on other
                ' sheets are rejected with a message and leave the stored address unchanged.
                If mstrSheetName <> Sh.Name Then
                    MsgBox("Select a range from the correct sheet (" & mstrSheetName & ")", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Select Range")
                    Exit Sub
                End If
            End If

            ' The address is built twice from the same target: once plain for storage, and once
            ' with the friendly-name flag for display. The flag is passed as text.
            strRangeAddress = Target.GetTypedRangeAddress(meRangeSelectType, CStr(False))
            strRangeAddressFriendly = Target.GetTypedRangeAddress(meRangeSelectType, CStr(mblnDisplayFriendlyNames))
            If mstrSheetName <> "" Then

                ' InStr returns the position of the first space, which converts to True when
                ' nonzero. So a sheet named Sales Data is quoted as 'Sales Data'! before the
                ' address, while Sheet1 stays unquoted.
                bIncludeSheetname = InStr(mstrSheetName, " ")
                strRangeAddress = CStr(IIf(bIncludeSheetname, "'" & mstrSheetName & "'", mstrSheetName)) & "!" & strRangeAddress
                strRangeAddressFriendly = CStr(IIf(bIncludeSheetname, "'" & mstrSheetName & "'", mstrSheetName)) & "!" & strRangeAddressFriendly
            End If

            ' Tag is written before Text because setting Text raises TextChanged and therefore
            ' Changed, and handlers should already see the new RangeAddress.
            txtRange.Tag = strRangeAddress
            txtRange.Text = strRangeAddressFriendly

            ' The Excel selection is then replaced by the range GetTypedRange returns for the
            ' configured type, so the sheet matches what was stored.
            oRange = Target.GetTypedRange(meRangeSelectType)

            mblnBypassExcelSelectEvent = True
            oRange.Select()
            mblnBypassExcelSelectEvent = False

            oRange = Nothing

            ' Changed is raised here as well as from TextChanged. A single selection therefore
            ' raises it twice, or once when the text did not change.
            RaiseEvent Changed(Me, Nothing)
        End If
        Exit Sub

ErrorHandler:
        ' The bypass flag is cleared so that an error during Select cannot leave the control
        ' ignoring all later selections.
        mblnBypassExcelSelectEvent = False
        MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Report Tools Add-in")
    End Sub

    Private Sub txtRange_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRange.TextChanged
        RaiseEvent Changed(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Starts the control active and read-only, and places the toggle button at the left edge with
    ''' the text box directly to its right.
    ''' </summary>
    Private Sub UserControl_Initialize()
        Active = True
        Locked = True

        cmdActive.Left = 0
        txtRange.Left = cmdActive.Width
    End Sub

    Private Sub IxmerixRangeSelector_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Clearing the WithEvents field detaches the selection handler from the workbook's events.
        moBook = Nothing
    End Sub
End Class
