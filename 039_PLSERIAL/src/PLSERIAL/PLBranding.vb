Namespace PLSERIAL
''' <summary>
''' Browsable, editable record class over the brand_config table. The host sets Parent, UI,
''' ConnectionString and INIFile, calls Check to gate entry, and then calls Refresh to load rows.
''' The navigation and field members then read those rows from rstData.
''' </summary>
Public Class PLBranding
    Implements PLLIB.IBrowsable
    Implements PLLIB.IEditable
    Implements PLLIB.IDisplay
    Implements PLLIB.ISnapDetails
    Implements PLLIB.ISignalUI
    Implements PLLIB.ISnapChooseIcon
    Implements PLLIB.ISnapOkToGo
    ''' <summary>
    ''' Holds the loaded brand_config rows. Every navigation and field member reads it, so it stays
    ''' Nothing until Refresh runs, and those members fail if they are called before then.
    ''' </summary>
    Private rstData As ADODB.Recordset
    Private moParent As PLLIB.IBrowsable 'In the PLBrowse model, clases can have parents
    Private moChildren As PLLIB.IBrowsable
    Private mlngExplorerLevel As Integer 'Level of the class in a hierarchy(explorer)
    Private mstrINI As String 'Full path to the INI file for this solution
    Public AppVersionEXE As String 'Version of this utility
    Private mstrConn As String
    Private moUI As Object
    ''' <summary>
    ''' The numeric values are compared with the integer that GetLicenseType parses out of the
    ''' company serial number.
    ''' </summary>
    Private Enum eLicenseLevel
        eMaster = 0
        eHighEnd = 1
        eLowEnd = 2
        eDeveloper = 3
    End Enum
    Private Enum TXSteps
        eCheckedForOldDongle = 1
        eOldDongleBackedUp = 2
        eKilledOldDOngle = 3
        eCreatedNewDongle = 4
        eUpdatedCoRecord = 5
    End Enum
    Private DeferredUpdateStepFiles
    Private Const G_APP_SCRAMBLE_KEY As String = "&$&Wabit%"
    Private mlngAttempts As Integer
    Private Structure udtCoDetails
        Dim Company As String
        Dim SerialNo As String
        Dim Cancelled As Boolean
    End Structure
    Private Structure RegisteredCoDetails
        Dim SerialNumber As String
        Dim Licences As Integer
        Dim PR1Licences As Integer
        Dim SecLicences As Integer
        Dim WebLicences As Integer
        Dim StdLicences As Integer
        Dim OLAPLicenses As Integer
    End Structure
    ''' <summary>
    ''' Closes the recordset only when it is open. On Error Resume Next stops a failing Close from
    ''' escaping while the object is being finalized.
    ''' </summary>
    Private Sub Class_Terminate()
        On Error Resume Next
        If Not rstData Is Nothing Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If
        rstData = Nothing
    End Sub
    ''' <summary>
    ''' Runs only when the garbage collector finalizes the object, so the recordset closes at a time
    ''' the caller does not control.
    ''' </summary>
    Protected Overrides Sub Finalize()
        Call Class_Terminate()
        MyBase.Finalize()
    End Sub

    Private ReadOnly Property BOF() As Boolean Implements PLLIB.IBrowsable.BOF
        Get
            BOF = rstData.BOF
        End Get
    End Property
    Private ReadOnly Property EOF() As Boolean Implements PLLIB.IBrowsable.EOF
        Get
            EOF = rstData.EOF
        End Get
    End Property
    Private Sub MoveLast() Implements PLLIB.IBrowsable.MoveLast
        rstData.MoveLast()
    End Sub
    Private Sub MovePrevious() Implements PLLIB.IBrowsable.MovePrevious
    End Sub
    Private Sub MoveNext() Implements PLLIB.IBrowsable.MoveNext
        rstData.MoveNext()
    End Sub
    Private Sub MoveFirst() Implements PLLIB.IBrowsable.MoveFirst
        rstData.MoveFirst()
    End Sub
    Private ReadOnly Property ID() As Integer Implements PLLIB.IBrowsable.ID
        Get
            ID = rstData.Fields("ID").Value
        End Get
    End Property
    Private ReadOnly Property Name() As String Implements PLLIB.IBrowsable.Name
        Get
            Name = rstData.Fields("Name").Value
        End Get
    End Property
    ''' <summary>
    ''' True only when the cursor is both before the first row and after the last row, which is how
    ''' ADO reports an empty recordset.
    ''' </summary>
    Private ReadOnly Property NoData() As Boolean Implements PLLIB.IBrowsable.NoData
        Get
            NoData = (rstData.EOF And rstData.BOF)
        End Get
    End Property
    ''' <summary>
    ''' Returns the same recordset object the class navigates, so moving the returned cursor also
    ''' moves this object's current row.
    ''' </summary>
    Private ReadOnly Property RawData() As ADOR.Recordset Implements PLLIB.IBrowsable.RawData
        Get
            RawData = rstData
        End Get
    End Property
    Private ReadOnly Property TypeKEY() As String Implements PLLIB.IBrowsable.TypeKEY
        Get
            TypeKEY = "BrandInfo"
        End Get
    End Property
    ''' <summary>
    ''' Level is recomputed from the parent on every call, so a class whose parent sits at level 1
    ''' becomes level 2. Any open recordset is closed before GData supplies the replacement. The
    ''' replacement is updateable so that edits can be written back to it.
    ''' </summary>
    Private Sub Refresh() Implements PLLIB.IBrowsable.Refresh
        Dim strSQL As String
        If Not moParent Is Nothing Then
            Level = moParent.Level + 1
        Else
            Level = 0
        End If
        If Not rstData Is Nothing Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If

        strSQL = "SELECT * " & vbCrLf & "FROM brand_config " & vbCrLf & ""
        rstData = GData.GetUpdateableRecordset(strSQL, "")

    End Sub
    ''' <summary>
    ''' Clearing the filter and moving to the first row make Find search every row from the top.
    ''' When no row matches, Find leaves EOF set, so the result is False. On an empty recordset,
    ''' MoveFirst raises an error before Find runs.
    ''' </summary>
    Private Function SSeek(ByVal ID As Integer) As Boolean Implements PLLIB.IBrowsable.SSeek
        rstData.Filter = ADODB.FilterGroupEnum.adFilterNone
        rstData.MoveFirst()
        Call rstData.Find(" ID = " & ID)
        SSeek = Not rstData.EOF
    End Function

    '~~> Part of PLLIB.IEditable implementation. Used to specify how the fields should be edited using the Auto-UI
    Private ReadOnly Property EditFields() As Collection Implements PLLIB.IEditable.EditFields
        Get
            ' Each field is keyed by its column name except tel, which is keyed Telephone, so any
            ' lookup by key must use that spelling.
            Dim Fields As New Collection

            With Fields
                .Add(FieldFactory("ID", "Solution ID", 3, 100, PLLIB.enumEditMethod.eReadOnly, False), Key:="id")
                .Add(FieldFactory("active", "Active", 3, 0, PLLIB.enumEditMethod.eYesNo, False), Key:="active")
                .Add(FieldFactory("pswd", "Password", 200, 20, PLLIB.enumEditMethod.ePassword, False), Key:="pswd")
                .Add(FieldFactory("company_name", "Company Name", 200, 100, , False), Key:="company_name")
                .Add(FieldFactory("app_soultion_name", "Solution Name", 200, 100, , False), Key:="app_soultion_name")
                .Add(FieldFactory("tel", "Telephone", 200, 100, , False), Key:="Telephone")
                .Add(FieldFactory("fax", "Fax", 200, 100, , False), Key:="fax")
                .Add(FieldFactory("website", "Website", 200, 100, , False), Key:="website")
                .Add(FieldFactory("email", "Email", 200, 50, , False), Key:="email")
                .Add(FieldFactory("support_url", "Support URL", 200, 100, , False), Key:="support_url")
                ' The image fields omit the final argument that the other fields pass as False, so
                ' they take FieldFactory's default for it.
                .Add(FieldFactory("splash_logo", "Splash Screen Image", 128, 220000, PLLIB.enumEditMethod.eImageSelector), Key:="splash_logo")
                .Add(FieldFactory("about_logo", "Company Info Screen Image", 128, 220000, PLLIB.enumEditMethod.eImageSelector), Key:="about_logo")
                .Add(FieldFactory("icon_app", "Application Icon", 128, 10000, PLLIB.enumEditMethod.eImageSelector), Key:="icon_app")
                .Add(FieldFactory("icon_rmng", "Report Manager Icon", 128, 10000, PLLIB.enumEditMethod.eImageSelector), Key:="icon_rmng")
                .Add(FieldFactory("icon_admin", "Administrator Tool Icon", 128, 10000, PLLIB.enumEditMethod.eImageSelector), Key:="icon_admin")
                .Add(FieldFactory("include_contact", "Include Contact Info", 3, 0, PLLIB.enumEditMethod.eYesNo, False), Key:="include_contact")
                .Add(FieldFactory("include_splash", "Include Splash Screen", 3, 0, PLLIB.enumEditMethod.eYesNo, False), Key:="include_splash")
                .Add(FieldFactory("include_rmng_brand", "Include Report Manager Branding", 3, 0, PLLIB.enumEditMethod.eYesNo, False), Key:="include_rmng_brand")
            End With
            EditFields = Fields

        End Get
    End Property

    '~~> Part of PLLIB.IEditable implementation. Used to specify how the fields should be edited using the Auto-UI
    Private Sub Update(ByVal Fields As Collection) Implements PLLIB.IEditable.Update
        ' Passes this object and fixed flags to a shared update routine. What those flags do is
        ' decided inside msub_IEditable_Update.
        Call msub_IEditable_Update(Fields, Me, False, False, "", Nothing, True)
    End Sub

    '~~> Part of PLLIB.IDisplay implementation. Used to specify an icon(preferably 32x32) or returns nothing.
    Private ReadOnly Property SmallIcon() As System.Drawing.Icon Implements PLLIB.IDisplay.SmallIcon
        Get
            ' Looks up the icon by TypeKEY ("BrandInfo"), whereas the snap-in Icon property looks
            ' it up by "PLBRANDING".
            SmallIcon = TryGetIcon(TypeKEY)
        End Get
    End Property

    '~~> Part of PLLIB.IDisplay implementation. Used to specify a largr icon(preferably 64x64) or returns nothing.
    Private ReadOnly Property LargeIcon() As stdole.StdPicture Implements PLLIB.IDisplay.LargeIcon
        Get

        End Get
    End Property

    '~~> Part of PLLIB.IDisplay implementation. Used to specify a preview image or returns nothing.
    Private ReadOnly Property Preview() As stdole.StdPicture Implements PLLIB.IDisplay.Preview
        Get

        End Get
    End Property
    '~~> Part of PLLIB.IBrowsable implementation. Returns in Human Readable format.
    Private ReadOnly Property TypeName() As String Implements PLLIB.IBrowsable.TypeName
        Get
            TypeName = "Solution Branding"
        End Get
    End Property

    '~~> Part of PLLIB.IBrowsable implementation. In PLBrowse model, clases can have childrenPLLIB.IBrowsable
    Private ReadOnly Property Children() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Children
        Get

        End Get
    End Property

    Private Property Level() As Integer Implements PLLIB.IBrowsable.Level
        Get
            Level = mlngExplorerLevel
        End Get
        Set(ByVal value As Integer)
            mlngExplorerLevel = value
        End Set
    End Property

    Private Property Parent() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Parent
        Get
            Parent = moParent
        End Get
        Set(ByVal value As PLLIB.IBrowsable)
            moParent = value
        End Set
    End Property

    Private ReadOnly Property Item(ByVal Name As String) As Object Implements PLLIB.IBrowsable.Item

        Get

        End Get
    End Property
    ''' <summary>
    ''' The setter stores the object first and then copies SystemID, SystemCode and LicensedCompany
    ''' into globals. Because On Error Resume Next is active, a UI object that lacks one of these
    ''' members leaves that global unchanged while the others are still copied.
    ''' </summary>
    Private Property UI() As Object Implements PLLIB.ISignalUI.UI
        Get

            UI = moUI
        End Get
        Set(ByVal value As Object)
            moUI = value
            On Error Resume Next
            glngSolutionIDFromUI = moUI.SystemID
            gstrSystemIDFromUI = moUI.SystemCode
            gstrSystemLicensedCompany = moUI.LicensedCompany
        End Set
    End Property
    Public ReadOnly Property INIFile() As String
        Get
            INIFile = mstrINI
        End Get
    End Property

    Private ReadOnly Property IconIdentifier() As String Implements PLLIB.ISnapChooseIcon.IconIdentifier
        Get
            IconIdentifier = "AAA93_BRANDMNGR"
        End Get
    End Property
    Private Property AutoRunRequested() As Boolean Implements PLLIB.ISnapDetails.AutoRunRequested
        Get
            AutoRunRequested = False
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property
    ''' <summary>
    ''' Sets the shared GData connection as well as the local copy. It must be set before Refresh,
    ''' Check or GetLicenseType, because all three query through GData.
    ''' </summary>
    Private WriteOnly Property ConnectionString() As String Implements PLLIB.ISnapDetails.ConnectionString
        Set(ByVal value As String)
            GData.ConnectionString = value
            mstrConn = value
        End Set
    End Property

    Private ReadOnly Property Icon() As Image Implements PLLIB.ISnapDetails.Icon
        Get
            ' Calls ToBitmap directly on whatever TryGetIcon returns.
            Return TryGetIcon("PLBRANDING").ToBitmap
        End Get
    End Property

    ''' <summary>
    ''' Write side of the INI path that the public INIFile property exposes read-only. It has a
    ''' different name because both members would otherwise be called INIFile.
    ''' </summary>
    Private WriteOnly Property INIFile1() As String Implements PLLIB.ISnapDetails.INIFile
        Set(ByVal value As String)
            mstrINI = value
        End Set
    End Property

    Private ReadOnly Property Title() As String Implements PLLIB.ISnapDetails.Title
        Get
            Title = "Solution Branding Manager"
        End Get
    End Property
    Private Sub AutoRun() Implements PLLIB.ISnapDetails.AutoRun

    End Sub
    Private ReadOnly Property CanClose() As Boolean Implements PLLIB.ISnapDetails.CanClose
        Get
            CanClose = False
        End Get
    End Property
    ''' <summary>
    ''' Prompts for the master password when no company exists or when the license level is
    ''' developer or master; otherwise it raises the developer-license error. Refusal is signalled
    ''' only by raising a named error, so callers must treat an exception as "not allowed". Because
    ''' Or evaluates both operands, GetLicenseType still runs when no company exists.
    ''' </summary>
    Private Sub Check() Implements PLLIB.ISnapOkToGo.Check
        If Not CompanyExists() Or IsIn(New Object() {eLicenseLevel.eDeveloper, eLicenseLevel.eMaster}, GetLicenseType()) Then
            Dim udtCreds As udtLoginCreds = Login(frmLogin.eLoginModes.ePasswordOnly, "Enter Solution Master Password", "", "")
            ' MAX(pswd) yields a single value even when brand_config holds several rows. MapNull
            ' turns a null result into an empty string, and the comparison below then matches an
            ' empty password entry.
            Dim strPassword As String = MapNull(GData.GetDataValue("SELECT MAX(pswd) FROM brand_config"), "")
            If udtCreds.Cancelled Then
                GLOB.AXLentAdmin.Errors("USER_CANCELLED").RaiseMe()
            ElseIf strPassword <> udtCreds.Pswd Then
                MsgBox("Login failed. Invalid password.", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Login Failed")
                GLOB.AXLentAdmin.Errors("USER_CANCELLED").RaiseMe()
            End If
        Else
            GLOB.AXLentAdmin.Errors("SOLUTION_DEVELOPER_LICENSE_REQUIRED").RaiseMe()
        End If
    End Sub
    ''' <summary>
    ''' Reads the company serial number. For serials longer than two characters, the text is
    ''' reversed, and if its second character is an underscore, the first character is kept as the
    ''' level. For example, "ABC_1" reverses to "1_CBA", which yields "1" and therefore eHighEnd. A
    ''' short serial such as "3" is parsed directly and gives eDeveloper. A number outside 0 to 3
    ''' falls back to eLowEnd. A non-numeric value, such as a long serial with no underscore before
    ''' its last character, falls back to eHighEnd.
    ''' </summary>
    Public Function GetLicenseType() As Integer
        Dim varLicType As Object
        varLicType = GData.GetDataValue("SELECT serial_number FROM company;")
        If Len(varLicType) > 2 Then
            'Use New Serial Number system
            varLicType = StrReverse(varLicType)
            If Mid(varLicType, 2, 1) = "_" Then
                varLicType = Left(varLicType, 1)
            End If
        End If
        If IsNumeric(varLicType) Then
            varLicType = CInt(varLicType)
            If IsIn(New Object() {eLicenseLevel.eLowEnd, eLicenseLevel.eHighEnd, eLicenseLevel.eDeveloper, eLicenseLevel.eMaster}, varLicType) Then
                GetLicenseType = varLicType
            Else
                GetLicenseType = eLicenseLevel.eLowEnd
            End If
        Else
            GetLicenseType = eLicenseLevel.eHighEnd
        End If


    End Function

End Class
End Namespace
