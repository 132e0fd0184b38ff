' Exposes one workstation licence row set to the admin explorer: PLLicence browses, edits, deletes
' and runs a custom action over the licence table through the IBrowsable, IEditable, IDisplay,
' IDeletable and ICustomMethods interfaces. IBrowsable_Refresh must run before any member that
' reads rstData, because it opens the recordset that they all read. The parent, which Delete,
' Update and ForceUpdate treat as a PLCompany, supplies the level, the free licence counts and the
' INI file. Edits are checked against the parent's free counts before msub_IEditable_Update stores
' them.
Imports PLLIB
Imports PLSERIAL.modIBrowsableExtensions

Namespace PLSERIAL
Public Class PLLicence
  Implements IBrowsable
  Implements IEditable
  Implements IDisplay
  Implements IDeletable
  Implements ICustomMethods


  ''' <summary>
  ''' Open ADO recordset over the licence table; it is replaced on every refresh and closed on
  ''' terminate.
  ''' </summary>
  Private rstData As ADODB.Recordset
  Private moParent As IBrowsable
  Private moChildren As IBrowsable
  Private mlngExplorerLevel As Integer


  ''' <summary>
  ''' Closes the recordset only when it is open, and ignores any error so teardown cannot fail.
  ''' </summary>
  Private Sub Class_Terminate_Renamed()
    On Error Resume Next
    If rstData IsNot Nothing Then
      If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
        rstData.Close()
      End If
    End If
    rstData = Nothing
  End Sub

  Public Enum eLicenseType
    eStdLicense
    ePR1License
    ewEBLicense
    eDisabledLicense
    eRMNGLicense
  End Enum

  ''' <summary>
  ''' Solution IDs, as the launcher numbers them, of the products whose registration the company
  ''' name for the update server and for import is read from.
  ''' </summary>
  Public Enum eSolutionType
    eSolutionTypeWageEasy = 24
    ePac3
    eSolutionTypeSybizVision5 = 52
  End Enum

  ''' <summary>
  ''' Paired by index with LicTypeDescs to fill the licence type combo, e.g. index 2 holds
  ''' ewEBLicense (value 2) beside "Request Server (WEB)", while index 3 holds eRMNGLicense (value
  ''' 4); eDisabledLicense has no entry, so it cannot be picked.
  ''' </summary>
  Private ReadOnly Property LicTypeIDs() As Object
    Get
      Return New Object() {eLicenseType.eStdLicense, eLicenseType.ePR1License, eLicenseType.ewEBLicense, eLicenseType.eRMNGLicense}
    End Get
  End Property

  Private ReadOnly Property LicTypeDescs() As Object
    Get
      Return New Object() {"Administrator (ADM)", "Report Viewer (PR1)", "Request Server (WEB)", "Report Manager (RMG)"}
    End Get
  End Property


  ReadOnly Property BOF() As Boolean Implements IBrowsable.BOF
    Get
      Return rstData.BOF
    End Get
  End Property

  ReadOnly Property Children() As IBrowsable Implements IBrowsable.Children
    Get
      Return moChildren
    End Get
  End Property

  ''' <summary>
  ''' Only "CLSID" is answered, in any letter case, as the assembly name plus "." plus "PLLicence";
  ''' any other name falls through and returns Nothing.
  ''' </summary>
  ReadOnly Property CurrentData(ByVal Name As String) As Object Implements IBrowsable.Item
    Get

      Select Case UCase(Name)

        Case "CLSID"
          Return My.Application.Info.AssemblyName + "." + Information.TypeName(Me)

      End Select

    End Get
  End Property

  ReadOnly Property EOF() As Boolean Implements IBrowsable.EOF
    Get
      Return rstData.EOF
    End Get
  End Property

  ReadOnly Property ID() As Integer Implements IBrowsable.ID
    Get
      Return rstData.Fields.Item("ID").Value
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

  ''' <summary>
  ''' The level is one deeper than the parent's (a parent at level 2 gives 3), or 0 with no parent.
  ''' </summary>
  Private Sub IBrowsable_Refresh() Implements IBrowsable.Refresh

    Dim strSQL As String

    If moParent IsNot Nothing Then
      Level = moParent.Level + 1
    Else
      Level = 0
    End If

    If rstData IsNot Nothing Then
      If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
        rstData.Close()
      End If
    End If

    ' No WHERE clause, so every licence row is loaded whatever the parent is.
    strSQL = "SELECT lic.* " & vbCrLf & _
              "FROM licence lic" & vbCrLf


    ' SQL CE connections open the whole table directly instead of running the query text.
    If GData.IsConnectionForSQLCE Then
      rstData = GData.GetUpdateableRecordsetForWholeTable("licence")
    Else
      rstData = GData.GetUpdateableRecordset(strSQL, "")
    End If


  End Sub

  Function IBrowsable_SSeek(ByVal ID As Integer) As Boolean Implements IBrowsable.SSeek

    ' Clearing the filter and rewinding lets the seek scan all rows; the result is True when a row
    ' with that ID was reached before EOF.
    With rstData
      .Filter = ADODB.FilterGroupEnum.adFilterNone
      .MoveFirst()
    End With

    modSQLCEHacks.SeekRecordsetByFieldValue(rstData, "ID", ID)

    Return rstData.EOF = False

  End Function

  Private Sub IDeletable_Delete() Implements IDeletable.Delete

    Dim oParentCompany As PLCompany
    Dim strSeialisationProcessAlias As String

    ' The parent's serialisation alias is only needed to word the confirmation message.
    If Parent IsNot Nothing Then
      oParentCompany = Parent
      strSeialisationProcessAlias = oParentCompany.SeialisationProcessAlias
      oParentCompany = Nothing
    End If

    If MsgBox(Glob.AxLentAdmin.GetLabel("DELETE_LIC_RESERIALISE", strSeialisationProcessAlias), MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Confirm Delete") = MsgBoxResult.Yes Then

      If (Parent IsNot Nothing) Then
        ' Under a TRIAL parent only the licence of this machine may be deleted, compared without
        ' regard to case; any other name raises before anything is removed.
        If Parent.Name = "TRIAL" Then
          If UCase(Name) <> UCase(GetWorkstationName()) Then
            GLOB.AxLentAdmin.Errors("CANNOT_DELETE_NON_LOCAL_LICENSE").RaiseMe(New Object() {Name})
          End If
        End If
      End If

      DeleteIBrowsableAndChildren(Me, Nothing)
      ' After the delete, the stored hash and every licence count column are cleared on all
      ' company rows, since there is no WHERE clause, and the parent is refreshed to show the
      ' change.
      GData.GetDataRecordset("UPDATE company SET hash = NULL , licences = NULL, std_licenses = NULL, pr1_licenses = NULL, web_licenses = NULL,  oth1_licenses = NULL")
      Parent.Refresh()
    Else
      ' Declining is raised as an error so the caller sees the delete as aborted, not as done.
      GLOB.AxLentAdmin.Errors("LIC_DELETE_ABORTED").RaiseMe()
    End If

  End Sub

  ''' <summary>
  ''' Builds a new collection keyed by field name on each read; name and last-used are always
  ''' view-only.
  ''' </summary>
  ReadOnly Property EditFields() As Collection Implements IEditable.EditFields
    Get

      EditFields = New Collection
      Dim bAllowed As Boolean

      EditFields.Add(FieldFactory("name", "Workstation", 200, 1000, enumEditMethod.ecViewOnly, False, Nothing, Nothing, ""), "name")
      EditFields.Add(FieldFactory("last_accessed", "Last Used", 200, 100, enumEditMethod.ecViewOnly, False, Nothing, Nothing, ""), "last_accessed")

      ' When the feature is present the field is a combo over the paired ID/description lists;
      ' otherwise Switch picks a view-then-edit text box and the label carries the update it
      ' needs.
      bAllowed = FeatureSupported(8)
      EditFields.Add(FieldFactory("lic_type", IIf(bAllowed, "Workstation License Type", "Workstation License Type (Requires MB3.1.0.PUP Update)"), 3, 0, Switch(bAllowed, enumEditMethod.ecEditCombo, Not bAllowed, enumEditMethod.ecViewThenEditTextBox), False, LicTypeIDs, LicTypeDescs, ""), "lic_type")

      bAllowed = FeatureSupported(10)
      EditFields.Add(FieldFactory("login_mode", IIf(bAllowed, "Login Mode", "Login Mode (Requires MB3.2.0.PUP Update)"), 3, 0, Switch(bAllowed, enumEditMethod.ecEditCombo, Not bAllowed, enumEditMethod.ecViewThenEditTextBox), False, IxmerixWSLoginModeIDs(False), IxmerixWSLoginModeDescs(False), ""), "login_mode")

    End Get
  End Property

  ReadOnly Property LargeIcon() As stdole.StdPicture Implements IDisplay.LargeIcon
    Get
    End Get
  End Property

  Private Sub IEditable_Update(ByVal Fields As Collection) Implements IEditable.Update

    Dim oParentCompany As PLCompany

    ' The free-count check runs only when the type really changes, so saving an unchanged type
    ' never fails for lack of licences.
    If Fields.Item("lic_type").Value <> rstData.Fields.Item("lic_type").Value Then

      ' A parent that is not a PLCompany makes the CType throw here.
      oParentCompany = CType(Parent, PLCompany)
      ' For each countable type, a free count of zero or less raises NO_AVAILABLE_LIC, e.g. moving
      ' to ePR1License while AvlblPR1LicCount is 0; eDisabledLicense has no count and passes.
      Select Case CType(Fields.Item("lic_type").Value, eLicenseType)

        Case eLicenseType.eStdLicense

          If oParentCompany.AvlblStdLicCount <= 0 Then _
            GLOB.AxLentAdmin.Errors("NO_AVAILABLE_LIC").RaiseMe(New [Object]() {Name, GetLicTypeDesc(CType(Fields.Item("lic_type").Value, eLicenseType))})

        Case eLicenseType.ePR1License

          If oParentCompany.AvlblPR1LicCount <= 0 Then _
            GLOB.AxLentAdmin.Errors("NO_AVAILABLE_LIC").RaiseMe(New [Object]() {Name, GetLicTypeDesc(CType(Fields.Item("lic_type").Value, eLicenseType))})

        Case eLicenseType.ewEBLicense

          If oParentCompany.AvlblWebLicCount <= 0 Then _
            GLOB.AxLentAdmin.Errors("NO_AVAILABLE_LIC").RaiseMe(New [Object]() {Name, GetLicTypeDesc(CType(Fields.Item("lic_type").Value, eLicenseType))})

        Case eLicenseType.eRMNGLicense

          If oParentCompany.AvlblRMNGLicCount <= 0 Then _
            GLOB.AxLentAdmin.Errors("NO_AVAILABLE_LIC").RaiseMe(New [Object]() {Name, GetLicTypeDesc(CType(Fields.Item("lic_type").Value, eLicenseType))})

      End Select
      oParentCompany = Parent
    End If

    ' The actual write of all fields to the recordset happens here, after the licence check has
    ' passed.
    msub_IEditable_Update(Fields, Me, False, False, "", Nothing, True)

  End Sub

  Property Level() As Integer Implements IBrowsable.Level
    Get
      Level = mlngExplorerLevel
    End Get
    Set(ByVal Value As Integer)
      mlngExplorerLevel = Value
    End Set
  End Property

  ReadOnly Property Name() As String Implements IBrowsable.Name
    Get
      Return rstData.Fields.Item("Name").Value
    End Get
  End Property

  ReadOnly Property NoData() As Boolean Implements IBrowsable.NoData
    Get
      ' Both flags are true together only when the recordset holds no rows.
      Return rstData.EOF And rstData.BOF
    End Get
  End Property

  Property Parent() As IBrowsable Implements IBrowsable.Parent
    Get
      Return moParent
    End Get
    Set(ByVal Value As IBrowsable)
      moParent = Value
    End Set
  End Property

  ReadOnly Property Preview() As stdole.StdPicture Implements IDisplay.Preview
    Get
    End Get
  End Property

  ReadOnly Property SmallIcon() As System.Drawing.Icon Implements IDisplay.SmallIcon
    Get
      Return TryGetIcon(TypeKEY)
    End Get
  End Property

  ReadOnly Property TypeKEY() As String Implements IBrowsable.TypeKEY
    Get
      Return "Licence"
    End Get
  End Property

  ReadOnly Property TypeName() As String Implements IBrowsable.TypeName
    Get
      Return "License"
    End Get
  End Property

  Private ReadOnly Property RawData() As ADOR.Recordset Implements IBrowsable.RawData
    Get
      RawData = rstData
    End Get
  End Property

  ''' <summary>
  ''' Paired by index with MethodDescList; both return Nothing for the two solution checks below,
  ''' which hides the action there.
  ''' </summary>
  Private ReadOnly Property iCustomMethods_MethodCallList() As Object Implements PLLIB.ICustomMethods.MethodCallList
    Get
      If IsSDKCore() Or IsEvdaviaDCS() Then Return Nothing
      Return New Object() {"ForceUpdate"}
    End Get
  End Property

  Private ReadOnly Property iCustomMethods_MethodDescList() As Object Implements PLLIB.ICustomMethods.MethodDescList
    Get
      If IsSDKCore() Or IsEvdaviaDCS() Then Return Nothing
      Return New Object() {"Force Updates at next Run"}
    End Get
  End Property

  ''' <summary>
  ''' Turns the named icon into the OLE picture type the menu needs.
  ''' </summary>
  Private ReadOnly Property iCustomMethods_Menu(ByVal Key As String) As stdole.StdPicture Implements PLLIB.ICustomMethods.Item
    Get
      Return CType(AxHostConverter.ImageToPictureDisp(TryGetIcon(Key).ToBitmap()), stdole.StdPicture)
    End Get
  End Property

  ''' <summary>
  ''' Only "ForceUpdate" is known, and it runs only after the user confirms; any other name raises
  ''' vbObjectError.
  ''' </summary>
  Private Sub iCustommethods_ExecMethod(ByVal Name As Object) Implements PLLIB.ICustomMethods.ExecMethod

    Select Case Name
      Case "ForceUpdate"
        If GLOB.AxLentAdmin.AskYesNoQuestion("CONFIRM_FORCE_SINGLE_CLI_UPADTES", New Object() {Me.Name}, "") = MsgBoxResult.Yes Then
          ForceUpdate()
        End If
      Case Else
        Err.Raise(vbObjectError, "PLLicence.ForceUpdate", "Unsupported Custom Method " & Name & ".")
    End Select

  End Sub

  Private ReadOnly Property iCustomMethods_UsesToolbar() As Boolean Implements ICustomMethods.UsesToolbar
    Get
      Return True
    End Get
  End Property

  ''' <summary>
  ''' Writes FORCE under the Trigger section, keyed by this workstation's name, into the parent
  ''' company's INI file.
  ''' </summary>
  Public Sub ForceUpdate()

    Dim oParent As PLCompany
    oParent = CType(Parent, PLCompany)
    SaveINISetting("Trigger", Name, "FORCE", oParent.INIFile)
    oParent = Nothing

  End Sub


  ''' <summary>
  ''' Compares the solution ID set from the UI with a fixed value; used only to hide the custom
  ''' method.
  ''' </summary>
  Private Function IsSDKCore() As Boolean
    If glngSolutionIDFromUI = 33 Then
      Return True
    Else
      Return False
    End If
  End Function

  Private Function IsEvdaviaDCS() As Boolean
    If glngSolutionIDFromUI = 27 Then
      Return True
    Else
      Return False
    End If
  End Function
End Class
End Namespace
