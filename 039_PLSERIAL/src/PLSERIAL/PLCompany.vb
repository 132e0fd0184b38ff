Imports ADODB
Imports PLLIB

Namespace PLSERIAL
''' <summary>
''' Root node of the License Manager: the company row of the metabase, with the workstation
''' licences (PLLicence) as its children. The licence counts are the ones stored on the company
''' row; a licence row holds one seat of its lic_type.
''' </summary>
Public Class PLCompany
    Implements IBrowsable, IDisplay, ISnapDetails, ICustomMethods

    Private rstData As Recordset
    Private moParent As IBrowsable
    Private moChildren As IBrowsable
    Private mlngExplorerLevel As Integer
    Private mstrINI As String

    Public AppVersionEXE As String
    Public ServerPath As String
    Public SeialisationProcessAlias As String = "serialization"

    Public WriteOnly Property CompanyName() As String
        Set(ByVal Value As String)
            gstrCompanyName = Value
        End Set
    End Property

    Public WriteOnly Property HTTPServer() As String
        Set(ByVal Value As String)
            gstrHTTPServer = Value
        End Set
    End Property

    Public WriteOnly Property UpdateServer() As String
        Set(ByVal Value As String)
            gstrUpdateServer = Value
        End Set
    End Property

    ' Set by the launcher like on the download centre; the telephone activation does not use them.
    Public WebServicePage As String
    Public UpdateRepository As String

    Public ReadOnly Property INIFile() As String
        Get
            Return mstrINI
        End Get
    End Property

    ''' <summary>
    ''' Seats of one licence type left: the count stored on the company row less the licences of
    ''' that type. For example std_licenses 3 with two ADM licences gives 1.
    ''' </summary>
    Private Function AvailableCount(ByVal CountField As String, ByVal LicType As PLLicence.eLicenseType) As Integer
        Return CInt(MapNull(GData.GetDataValue("SELECT MAX(" & CountField & ") FROM company"), 0)) - _
               CInt(GData.GetDataValue("SELECT COUNT(*) FROM licence WHERE lic_type = " & CInt(LicType)))
    End Function

    Public ReadOnly Property AvlblStdLicCount() As Integer
        Get
            Return AvailableCount("std_licenses", PLLicence.eLicenseType.eStdLicense)
        End Get
    End Property

    Public ReadOnly Property AvlblPR1LicCount() As Integer
        Get
            Return AvailableCount("pr1_licenses", PLLicence.eLicenseType.ePR1License)
        End Get
    End Property

    Public ReadOnly Property AvlblWebLicCount() As Integer
        Get
            Return AvailableCount("web_licenses", PLLicence.eLicenseType.ewEBLicense)
        End Get
    End Property

    Public ReadOnly Property AvlblRMNGLicCount() As Integer
        Get
            Return AvailableCount("oth1_licenses", PLLicence.eLicenseType.eRMNGLicense)
        End Get
    End Property

    ''' <summary>
    ''' Total seats left: the licences count less every licence that is not disabled.
    ''' </summary>
    Public ReadOnly Property AvlblLicCount() As Integer
        Get
            Return CInt(MapNull(GData.GetDataValue("SELECT MAX(licences) FROM company"), 0)) - _
                   CInt(GData.GetDataValue("SELECT COUNT(*) FROM licence WHERE lic_type <> " & CInt(PLLicence.eLicenseType.eDisabledLicense)))
        End Get
    End Property

    ''' <summary>
    ''' Writes the default server and template paths, taken from ServerPath, on the company row.
    ''' </summary>
    Public Sub SetPathDefaults()
        Dim oMe As IBrowsable = Me
        oMe.Refresh()
        If oMe.NoData Then GLOB.AXLentAdmin.Errors("ERR_NO_COMPANY").RaiseMe()
        rstData.Fields("svd").Value = ServerPath
        rstData.Fields("xlt").Value = ServerPath & "Templates\"
        rstData.Update()
    End Sub

#Region " IBrowsable "

    Private ReadOnly Property IBrowsable_BOF() As Boolean Implements IBrowsable.BOF
        Get
            Return rstData.BOF
        End Get
    End Property

    Private ReadOnly Property IBrowsable_Children() As IBrowsable Implements IBrowsable.Children
        Get
            If moChildren Is Nothing Then moChildren = New PLLicence
            moChildren.Parent = Me
            Return moChildren
        End Get
    End Property

    Private ReadOnly Property IBrowsable_Item(ByVal Name As String) As Object Implements IBrowsable.Item
        Get
            Select Case UCase(Name)
                Case "CLSID"
                    Return My.Application.Info.AssemblyName + "." + Information.TypeName(Me)
            End Select
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property IBrowsable_EOF() As Boolean Implements IBrowsable.EOF
        Get
            Return rstData.EOF
        End Get
    End Property

    Private ReadOnly Property IBrowsable_ID() As Integer Implements IBrowsable.ID
        Get
            Return rstData.Fields("ID").Value
        End Get
    End Property

    Private Property IBrowsable_Level() As Integer Implements IBrowsable.Level
        Get
            Return mlngExplorerLevel
        End Get
        Set(ByVal Value As Integer)
            mlngExplorerLevel = Value
        End Set
    End Property

    Private ReadOnly Property IBrowsable_Name() As String Implements IBrowsable.Name
        Get
            Return rstData.Fields("Name").Value
        End Get
    End Property

    Private ReadOnly Property IBrowsable_NoData() As Boolean Implements IBrowsable.NoData
        Get
            Return rstData.EOF And rstData.BOF
        End Get
    End Property

    Private Property IBrowsable_Parent() As IBrowsable Implements IBrowsable.Parent
        Get
            Return moParent
        End Get
        Set(ByVal Value As IBrowsable)
            moParent = Value
        End Set
    End Property

    Private ReadOnly Property IBrowsable_RawData() As ADOR.Recordset Implements IBrowsable.RawData
        Get
            Return rstData
        End Get
    End Property

    Private ReadOnly Property IBrowsable_TypeKEY() As String Implements IBrowsable.TypeKEY
        Get
            Return "Company"
        End Get
    End Property

    Private ReadOnly Property IBrowsable_TypeName() As String Implements IBrowsable.TypeName
        Get
            Return "Company"
        End Get
    End Property

    Private Sub IBrowsable_MoveFirst() Implements IBrowsable.MoveFirst
        rstData.MoveFirst()
    End Sub

    Private Sub IBrowsable_MoveLast() Implements IBrowsable.MoveLast
        rstData.MoveLast()
    End Sub

    Private Sub IBrowsable_MoveNext() Implements IBrowsable.MoveNext
        rstData.MoveNext()
    End Sub

    Private Sub IBrowsable_MovePrevious() Implements IBrowsable.MovePrevious
    End Sub

    Private Sub IBrowsable_Refresh() Implements IBrowsable.Refresh
        If moParent IsNot Nothing Then
            mlngExplorerLevel = moParent.Level + 1
        Else
            mlngExplorerLevel = 0
        End If
        If rstData IsNot Nothing Then
            If rstData.State = ObjectStateEnum.adStateOpen Then rstData.Close()
        End If
        If GData.IsConnectionForSQLCE Then
            rstData = GData.GetUpdateableRecordsetForWholeTable("company")
        Else
            rstData = GData.GetUpdateableRecordset("SELECT co.* " & vbCrLf & "FROM company co" & vbCrLf, "")
        End If
    End Sub

    Private Function IBrowsable_SSeek(ByVal ID As Integer) As Boolean Implements IBrowsable.SSeek
        rstData.Filter = FilterGroupEnum.adFilterNone
        rstData.MoveFirst()
        modSQLCEHacks.SeekRecordsetByFieldValue(rstData, "ID", ID)
        Return Not rstData.EOF
    End Function

#End Region

#Region " IDisplay "

    Private ReadOnly Property IDisplay_LargeIcon() As stdole.StdPicture Implements IDisplay.LargeIcon
        Get
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property IDisplay_Preview() As stdole.StdPicture Implements IDisplay.Preview
        Get
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property IDisplay_SmallIcon() As System.Drawing.Icon Implements IDisplay.SmallIcon
        Get
            Return TryGetIcon("Company")
        End Get
    End Property

#End Region

#Region " ISnapDetails "

    Private Property ISnapDetails_AutoRunRequested() As Boolean Implements ISnapDetails.AutoRunRequested
        Get
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    Private ReadOnly Property ISnapDetails_CanClose() As Boolean Implements ISnapDetails.CanClose
        Get
            Return True
        End Get
    End Property

    Private WriteOnly Property ISnapDetails_ConnectionString() As String Implements ISnapDetails.ConnectionString
        Set(ByVal Value As String)
            If GData Is Nothing Then Main()
            GData.ConnectionString = Value
        End Set
    End Property

    Private ReadOnly Property ISnapDetails_Icon() As System.Drawing.Image Implements ISnapDetails.Icon
        Get
            Return TryGetImage("COMPANY")
        End Get
    End Property

    Private WriteOnly Property ISnapDetails_INIFile() As String Implements ISnapDetails.INIFile
        Set(ByVal Value As String)
            mstrINI = Value
            gstrINI = Value
        End Set
    End Property

    Private ReadOnly Property ISnapDetails_Title() As String Implements ISnapDetails.Title
        Get
            Return "License Manager"
        End Get
    End Property

    Private Sub ISnapDetails_AutoRun() Implements ISnapDetails.AutoRun
    End Sub

#End Region

#Region " ICustomMethods "

    Private ReadOnly Property ICustomMethods_MethodCallList() As Object Implements ICustomMethods.MethodCallList
        Get
            Return New Object() {"AddLicence", "TelSerialise"}
        End Get
    End Property

    Private ReadOnly Property ICustomMethods_MethodDescList() As Object Implements ICustomMethods.MethodDescList
        Get
            Return New Object() {GLOB.AXLentAdmin.GetLabel("MODE_ADD_LIC"), "Telephone " & SeialisationProcessAlias}
        End Get
    End Property

    Private ReadOnly Property ICustomMethods_Item(ByVal Key As String) As stdole.StdPicture Implements ICustomMethods.Item
        Get
            Return CType(AxHostConverter.ImageToPictureDisp(TryGetIcon(Key).ToBitmap()), stdole.StdPicture)
        End Get
    End Property

    Private ReadOnly Property ICustomMethods_UsesToolbar() As Boolean Implements ICustomMethods.UsesToolbar
        Get
            Return True
        End Get
    End Property

    Private Sub ICustomMethods_ExecMethod(ByVal Name As Object) Implements ICustomMethods.ExecMethod
        Select Case Name
            Case "AddLicence"
                AddLicence()
            Case "TelSerialise"
                TelSerialise()
            Case Else
                Err.Raise(vbObjectError, "PLCompany.ExecMethod", "Unsupported Custom Method " & Name & ".")
        End Select
    End Sub

#End Region

    ''' <summary>
    ''' Adds a licence for a workstation by hand: the user confirms, picks a type that still has
    ''' free seats and names the workstation (this one by default).
    ''' </summary>
    Public Sub AddLicence()
        Dim frm As frmSelLicType
        Dim strWorkstation As String
        Dim oLicences As IBrowsable

        If MsgBox(GLOB.AXLentAdmin.GetLabel("ADD_LICENSE_MANUAL"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, GLOB.AXLentAdmin.GetLabel("MODE_ADD_LIC")) <> MsgBoxResult.Yes Then Exit Sub

        frm = New frmSelLicType
        frm.NoExplain = True
        frm.Parent_Renamed = Me
        frm.ShowDialog()
        If frm.Cancelled Then
            frm.Close()
            Exit Sub
        End If
        strWorkstation = InputBox("Workstation", GLOB.AXLentAdmin.GetLabel("MODE_ADD_LIC"), GetWorkstationName())
        If strWorkstation = "" Then
            frm.Close()
            Exit Sub
        End If

        oLicences = CType(Me, IBrowsable).Children
        oLicences.Refresh()
        With oLicences.RawData
            .AddNew()
            .Fields("name").Value = strWorkstation
            .Fields("lic_type").Value = frm.Selection
            .Update()
        End With
        frm.Close()
        oLicences.Refresh()
    End Sub

    ''' <summary>
    ''' Telephone activation. The company must exist (the user may create it here) and hold a
    ''' serial number; the dialog shows a random verification code and takes back the licence
    ''' counts, the check sum and the pin given by the licence desk. The counts must add up and
    ''' match the check sum. The pin is worked out by the licence desk from the verification code;
    ''' this library holds no way to check it, so every pin is refused.
    ''' </summary>
    Public Sub TelSerialise()
        Dim oMe As IBrowsable = Me
        Dim frm As frmTelSerialise
        Dim frmCo As frmCompany

        oMe.Refresh()
        If oMe.NoData Then
            If GLOB.AXLentAdmin.AskYesNoQuestion("NO_COMPANY") <> MsgBoxResult.Yes Then GLOB.AXLentAdmin.Errors("ERR_NO_COMPANY").RaiseMe()
            frmCo = New frmCompany
            frmCo.ShowDialog()
            If frmCo.Cancelled Then GLOB.AXLentAdmin.Errors("ERR_NO_COMPANY").RaiseMe()
            CreateCompany(oMe, frmCo.Company, frmCo.SerialNo)
            frmCo.Close()
            oMe = Me
            oMe.Refresh()
        End If
        If CStr(MapNull(rstData.Fields("serial_number").Value, "")) = "" Then GLOB.AXLentAdmin.Errors("NO_SERIAL").RaiseMe(New Object() {oMe.Name})

        Randomize()
        frm = New frmTelSerialise
        frm.RandPin = CStr(CInt(Int(Rnd() * 900000)) + 100000)
        frm.DDate = Format(Now, "dd-MMM-yyyy")
        frm.PLSERIALVer = My.Application.Info.Version.ToString
        frm.ShowDialog()
        Try
            If frm.Cancelled Then GLOB.AXLentAdmin.Errors("USER_CANCELLED").RaiseMe()
            If frm.LicCount < frm.PR1LicCount + frm.COMLicCount + frm.RMNGLicCount Then GLOB.AXLentAdmin.Errors("LIC_COUNT_DISCONTINUITY").RaiseMe()
            If frm.UserCheckSum <> CStr(frm.GetCheckSum()) Then GLOB.AXLentAdmin.Errors("INVALID_LIC_CHECKSUM").RaiseMe(New Object() {frm.UserCheckSum})
            GLOB.AXLentAdmin.Errors("INVALID_TEL_PIN").RaiseMe(New Object() {frm.PinCode})
        Finally
            frm.Close()
        End Try
    End Sub

End Class
End Namespace
