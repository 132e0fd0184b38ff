''' <summary>
''' Helpers, flags and enums the import/export code calls that its own modules do not hold.
''' </summary>
Friend Module modObvoLorHelpers

    ' Pastel version flags; the host sets them, they stay False here.
    Public gblnPastelLowVer As Boolean
    Public gblnPastelHighVer As Boolean

    ''' <summary>
    ''' Solutions whose report packs are exported without the metabase-version and stamp questions.
    ''' </summary>
    Public Enum eSolutions
        HealthAndSafety = 40
        ConditionMonitoring = 41
        ProceedsManagement = 42
        LoanManagement = 43
    End Enum

    ''' <summary>
    ''' Folder-browser flags (BROWSEINFO.ulFlags).
    ''' </summary>
    Public Enum eBIF
        BIF_RETURNONLYFSDIRS = 1
    End Enum

    ''' <summary>
    ''' Copies over an existing (also read-only) target.
    ''' </summary>
    Public Sub RobustFileCopy(ByVal Source As String, ByVal Destination As String)
        If Dir(Destination) <> "" Then SetAttr(Destination, FileAttribute.Normal)
        FileCopy(Source, Destination)
    End Sub

    Public Function IsThisWinVista() As Boolean
        IsThisWinVista = Environment.OSVersion.Platform = PlatformID.Win32NT And Environment.OSVersion.Version.Major >= 6
    End Function

    ' The status window's Vista message hook: the window needs none under .NET's own message loop.
    Public Sub HookAttach()
    End Sub

    Public Sub HookDetach()
    End Sub

    Public Function RunningInIDE() As Boolean
        RunningInIDE = False
    End Function

    Public Function AppVersion() As String
        AppVersion = My.Application.Info.Version.ToString()
    End Function

    ''' <summary>
    ''' Lets the user pick from Items in a list; returns the chosen items as an array, or Nothing
    ''' when cancelled.
    ''' </summary>
    Public Function GetSelectedPopup(ByVal Items As Object, ByVal MultiSelect As Boolean, ByVal Descriptive As String, ByVal Owner As Object, ByVal DefaultIndex As Integer, ByVal Sorted As Boolean, ByVal Left As Integer) As Object
        Dim frm As New Form With {.Text = "Choose " & Descriptive, .FormBorderStyle = FormBorderStyle.FixedDialog, .ClientSize = New Size(260, 230), .StartPosition = FormStartPosition.CenterScreen}
        Dim lst As New ListBox With {.Bounds = New Rectangle(5, 5, 250, 185), .Sorted = Sorted, .SelectionMode = IIf(MultiSelect, SelectionMode.MultiExtended, SelectionMode.One)}
        Dim cmdOk As New Button With {.Text = "OK", .Bounds = New Rectangle(180, 198, 75, 25), .DialogResult = DialogResult.OK}
        Dim vItem As Object
        For Each vItem In Items
            lst.Items.Add(vItem)
        Next
        If lst.Items.Count > DefaultIndex Then lst.SelectedIndex = DefaultIndex
        frm.Controls.AddRange(New Control() {lst, cmdOk})
        frm.AcceptButton = cmdOk
        If frm.ShowDialog() = DialogResult.OK And lst.SelectedItems.Count > 0 Then
            Dim aRet(lst.SelectedItems.Count - 1) As Object
            lst.SelectedItems.CopyTo(aRet, 0)
            GetSelectedPopup = aRet
        Else
            GetSelectedPopup = Nothing
        End If
        frm.Dispose()
    End Function
    Public Sub CentreFormOnScreen(ByRef frmX As Form)
        frmX.StartPosition = FormStartPosition.CenterScreen
    End Sub

    Public Sub CentreFormOverForm(ByRef frmX As Form, ByRef frmParent As Form)
        frmX.StartPosition = FormStartPosition.Manual
        frmX.Left = frmParent.Left + (frmParent.Width - frmX.Width) / 2
        frmX.Top = System.Math.Max(0, frmParent.Top + (frmParent.Height - frmX.Height) / 2)
    End Sub

    ''' <summary>
    ''' Fills a combo with field 1 of each record, field 0 kept as the item data.
    ''' </summary>
    Public Sub PopulateComboBox(ByRef lstX As ComboBox, ByRef rstData As Object, Optional ByVal blnClearFirst As Boolean = True)
        If blnClearFirst Then lstX.Items.Clear()
        Do Until rstData.EOF
            lstX.Items.Add(CStr(rstData.Fields(1).Value))
            Microsoft.VisualBasic.Compatibility.VB6.SetItemData(lstX, lstX.Items.Count - 1, CInt(rstData.Fields(0).Value))
            rstData.MoveNext()
        Loop
    End Sub

    ''' <summary>
    ''' 0 to Count - 1.
    ''' </summary>
    Public Function GetIndexArray(ByVal Count As Integer) As Object
        Dim aRet(Count - 1) As Object, i As Integer
        For i = 0 To Count - 1
            aRet(i) = i
        Next
        GetIndexArray = aRet
    End Function

    ''' <summary>
    ''' Lets the user choose one of Descriptions; returns the matching entry of Values, or -1 when cancelled.
    ''' </summary>
    Public Function UserSelectOption(ByVal Values As Object, ByVal Descriptions As Object, ByVal Title As String, ByVal Prompt As String, Optional ByVal HelpPage As String = "", Optional ByVal OKText As String = "OK", Optional ByVal CancelText As String = "Cancel", Optional ByVal DefaultIndex As Integer = 0) As Object
        Dim vChoice As Object = GetSelectedPopup(Descriptions, False, Title, Nothing, DefaultIndex, False, -1)
        If IsArray(vChoice) Then
            UserSelectOption = Values(Array.IndexOf(CType(Descriptions, Array), vChoice(0)))
        Else
            UserSelectOption = -1
        End If
    End Function

    ''' <summary>
    ''' Creates the class; when it can't and RaiseErrorIfCant is set, raises the given catalogue error.
    ''' </summary>
    Public Function TryGetObject(ByVal CLASSID As String, ByVal RaiseErrorIfCant As Boolean, Optional ByVal GLOB_ERROR_TO_THROW_CODE As String = "CANT_GET_OBJECT") As Object
        On Error Resume Next
        TryGetObject = CreateObject(CLASSID)
        If Err.Number Then
            Dim xd As String = Err.Description
            On Error GoTo 0
            If RaiseErrorIfCant Then GLOB.AXLentAdmin.Errors.Item(GLOB_ERROR_TO_THROW_CODE).RaiseMe(CLASSID, xd)
        End If
    End Function

    Public Function DoesSheetExist(ByRef TheBook As Object, ByVal SheetName As String, Optional ByRef Raiserror As Boolean = False) As Boolean
        Dim oSheet As Object
        For Each oSheet In TheBook.Worksheets
            If UCase(oSheet.Name) = UCase(SheetName) Then Return True
        Next
        If Raiserror Then Err.Raise(vbObjectError + 1, "DoesSheetExist", "The sheet [" & SheetName & "] does not exist.")
        Return False
    End Function

    Public Function BindExistingSheet(ByRef TheBook As Object, ByVal SheetName As String) As Object
        BindExistingSheet = TheBook.Worksheets(SheetName)
    End Function

    Public Function DoesRangeExist(ByVal Name As String, ByRef TheSheet As Object, Optional ByVal ThrowError As Boolean = False) As Boolean
        Dim oRange As Object
        On Error Resume Next
        oRange = TheSheet.Range(Name)
        DoesRangeExist = Not oRange Is Nothing And Err.Number = 0
        On Error GoTo 0
        If Not DoesRangeExist And ThrowError Then Err.Raise(vbObjectError + 1, "DoesRangeExist", "The range [" & Name & "] does not exist.")
    End Function
End Module

''' <summary>
''' Report entity types as stored in report_entity.report_entity_type_id.
''' </summary>
Friend Module PLEnums
    Public Enum enumReportEntityOperationTypes
        eUnionReport = 9
        eReportLevelIndicator = 15
    End Enum
End Module
