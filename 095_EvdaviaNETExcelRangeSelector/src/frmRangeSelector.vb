' A form that captures a cell range the user selects in an Excel workbook and hands it back to a
' caller. The workbook's SheetSelectionChange event drives the capture while the form is active.
' Each selection is reshaped by modExcelProcs according to the selection type. The full address is
' stored in the text box's Tag and a display address in its Text, and the reshaped range is
' reselected in Excel. The completion button raises SelectionMade with the workbook's active sheet
' name and both addresses, and closing the form raises UserCancelled.
Imports System.Windows.Forms
Imports Microsoft.Office.Interop

Public Class frmRangeSelector
    Public Cancelled As Boolean

#Region "Variables"

    ''' <summary>
    ''' Declared WithEvents so this workbook's SheetSelectionChange reaches the handler below;
    ''' assigning a different workbook moves the subscription to it.
    ''' </summary>
    Private WithEvents moBook As Microsoft.Office.Interop.Excel.Workbook
    ''' <summary>
    ''' When non-empty, selections on other sheets are rejected and captured addresses are prefixed
    ''' with this name.
    ''' </summary>
    Private mstrSheetName As String

    Public Parent As System.Windows.Forms.Form
    Public ParentTextBox As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Passed to modExcelProcs to decide how the selected range is reshaped; defaults to a block.
    ''' </summary>
    Private meRangeSelectType As eRangeSelectType = eRangeSelectType.eBlock
    Private mblnDisplayFriendlyNames As Boolean
    ''' <summary>
    ''' Set only around the handler's own Select call, so the selection event that call raises is
    ''' ignored instead of re-entering the handler.
    ''' </summary>
    Private mblnBypassExcelSelectEvent As Boolean
    ''' <summary>
    ''' When False the selection handler exits at once, so Excel selections are not captured.
    ''' </summary>
    Private mblnActive As Boolean
    Private mblnLocked As Boolean

    ''' <summary>
    ''' Frees the unmanaged icon handle that Bitmap.GetHicon creates in AssignBitmapToFormIcon.
    ''' </summary>
    Private Declare Function DestroyIcon Lib "user32" (ByVal hIcon As IntPtr) As Boolean
#End Region

#Region "Properties"

    Public Event Changed()
    Public Event Activated()
    Public Event DeActivated()
    Public Event UserCancelled()

    Public Event SelectionMade(ByVal SheetName As String, ByVal RangeName As String, ByVal RangeFriendlyName As String)

    '************************************************************
    Public Property Locked() As Boolean
        Get
            Return mblnLocked
        End Get
        Set(ByVal Value As Boolean)
            mblnLocked = Value
            Dim objUserControl As Object
            If objUserControl IsNot Nothing Then objUserControl.Locked = mblnLocked
        End Set
    End Property
    Public Property Active() As Boolean
        Get
            Return mblnActive
        End Get
        Set(ByVal Value As Boolean)

            ' The setter raises Activated or DeActivated on every assignment, even when the value
            ' is unchanged.
            mblnActive = Value


            If mblnActive Then
                RaiseEvent Activated()
            Else
                RaiseEvent DeActivated()
            End If
        End Set
    End Property
    Public Property SelectRangeType() As eRangeSelectType
        Get
            SelectRangeType = meRangeSelectType
        End Get
        Set(ByVal Value As eRangeSelectType)
            meRangeSelectType = Value
        End Set
    End Property

    Public WriteOnly Property DisplayFriendlyNames() As Boolean
        Set(ByVal Value As Boolean)
            mblnDisplayFriendlyNames = Value
        End Set
    End Property
    Public Property TheWorkBook() As Microsoft.Office.Interop.Excel.Workbook
        Get
            Return moBook
        End Get
        Set(ByVal Value As Microsoft.Office.Interop.Excel.Workbook)
            moBook = Value
        End Set
    End Property
    Public Property WorkSheetName() As String
        Get
            Return mstrSheetName
        End Get
        Set(ByVal Value As String)
            mstrSheetName = Value
        End Set
    End Property
    Public Property RangeAddress() As String
        Get
            ' The full address is kept in Tag, apart from the friendly text shown to the user.
            Return txtRange.Tag
        End Get
        Set(ByVal Value As String)
            txtRange.Tag = Value
        End Set
    End Property
    Public Property RangeAddressFriendly() As String
        Get
            Return txtRange.Text
        End Get
        Set(ByVal Value As String)
            txtRange.Text = Value
        End Set
    End Property

#End Region

    Private Sub UserControl_Initialize()
        Active = True
        Locked = True
        Dim objActiveButton As Object, objRangeText As Object
        objRangeText.Left = 0
        objActiveButton.Left = objRangeText.Width
    End Sub
    ''' <summary>
    ''' The address is built twice from the same Target, once for Tag and once for display. The
    ''' range is then reselected so Excel shows the reshaped range.
    ''' </summary>
    Private Sub moBook_SheetSelectionChange1(ByVal Sh As Object, ByVal Target As Microsoft.Office.Interop.Excel.Range) Handles moBook.SheetSelectionChange
        Dim lngSheetCount As Integer
        Dim strRangeAddress As String
        Dim strRangeAddressF As String
        Dim rngSelectRange As Excel.Range


        On Error GoTo HandleErr

        If mblnBypassExcelSelectEvent = True Then
            Exit Sub
        End If

        If Not mblnActive Then
            Exit Sub
        End If

        ' For example, if the sheet name is Data and the user selects on Sheet2, a warning is
        ' shown and the previous address is kept.
        If mstrSheetName <> "" Then
            'If passed in sheetname, only let user select a range on that sheet
            If mstrSheetName <> Sh.Name Then
                MsgBox(String.Format(modLangResource.GetResValue("MSGBOX_SELECTWARNING_MSG", "Select a range from the correct sheet ({0})"), mstrSheetName), MsgBoxStyle.Exclamation, modLangResource.GetResValue("MSGBOX_SELECTWARNING_TITLE", "Select Range"))   'Select a range from the correct sheet ({0})
                Exit Sub
            End If
        End If

        strRangeAddress = modExcelProcs.GetTypedRangeAddress(Target, meRangeSelectType)

        ' The False argument gives the display form; the result above becomes the stored address.
        strRangeAddressF = modExcelProcs.GetTypedRangeAddress(Target, meRangeSelectType, False)


        ' Names containing a space are quoted: for sheet My Sheet and a returned address A1:B2
        ' this gives 'My Sheet'!A1:B2.
        If mstrSheetName > "" Then
            Dim mlngHasSpace As Boolean

            'New up selected range address to add sheet name if passed in
            mlngHasSpace = (InStr(mstrSheetName, " ") > 0)
            strRangeAddress = IIf(mlngHasSpace = True, "'" & mstrSheetName & "'", mstrSheetName) & "!" & strRangeAddress
            strRangeAddressF = IIf(mlngHasSpace = True, "'" & mstrSheetName & "'", mstrSheetName) & "!" & strRangeAddressF

        End If

        txtRange.Tag = strRangeAddress
        ' Setting Text fires TextChanged, which raises Changed, so Changed is raised here as well
        ' as at the end.
        txtRange.Text = strRangeAddressF

        rngSelectRange = GetTypedRange(Target, meRangeSelectType)
        ' Wraps Select so the SheetSelectionChange it triggers is skipped by the check at the top.
        mblnBypassExcelSelectEvent = True
        rngSelectRange.Select()
        mblnBypassExcelSelectEvent = False

        RaiseEvent Changed()
        Exit Sub

HandleErr:
        ' Clearing the flag here keeps a failure during Select from leaving all later selections
        ' ignored.
        mblnBypassExcelSelectEvent = False
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, mstrSheetName)
        Exit Sub
    End Sub

    Private Sub RangeSelector_Activated() Handles Me.Activated

    End Sub

    Private Sub frmRangeSelector_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Every close, including after a completed selection, raises UserCancelled.
        RaiseEvent UserCancelled()
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            AssignBitmapToFormIcon(My.Resources.rangeSelector, Me)

            ' Raises Activated once the form loads.
            Me.Active = True
        Catch ex As Exception
            MessageBox.Show("Form_load Error : " + ex.Message)
        End Try

    End Sub

    Private Sub cmdActive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdActive.Click
        Try

            ' Toggles capture on and off, raising Activated or DeActivated each time.
            Active = Not Active
        Catch ex As Exception
            MessageBox.Show("cmdActive_Click Error : " + ex.Message)
        End Try

    End Sub



    Private Sub txtRange_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRange.TextChanged
        Try

            RaiseEvent Changed()

        Catch ex As Exception
            MessageBox.Show("txtRange_TextChanged Error : " + ex.Message)
        End Try


    End Sub

    Public Sub AssignBitmapToFormIcon(ByVal bmp As Bitmap, ByRef theForm As Form)
        ' GetHicon returns an unmanaged handle that Icon.FromHandle does not take ownership of.
        ' The form therefore gets a clone, and the temporary icon and handle are released
        ' afterwards.
        Dim hIcon As IntPtr = bmp.GetHicon
        Dim icoLocal As Icon = Icon.FromHandle(hIcon)
        theForm.Icon = CType(icoLocal.Clone(), Icon)
        icoLocal.Dispose()
        icoLocal = Nothing
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then DestroyIcon(hIcon)
    End Sub


    Private Sub btnSelectionComplete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectionComplete.Click

        Try

            Dim Msheetname As String
            Msheetname = ""
            ' The sheet name comes from the workbook's active sheet at click time, not from the
            ' configured sheet name.
            Msheetname = TheWorkBook.ActiveSheet.Name
            RaiseEvent SelectionMade(Msheetname, RangeAddress, RangeAddressFriendly)

            ' Lets pending window messages run after subscribers handle SelectionMade.
            Application.DoEvents()
        Catch exc As Exception
            MessageBox.Show("btnSelectionComplete Error : " + exc.Message)

        End Try

    End Sub


    Public Sub New(ByRef TheBook As Microsoft.Office.Interop.Excel.Workbook)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        moBook = TheBook
    End Sub

End Class
