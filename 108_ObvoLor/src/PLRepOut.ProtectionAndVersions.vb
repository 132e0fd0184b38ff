Imports System.IO
Imports Microsoft.Office.Interop.Excel
Imports VB = Microsoft.VisualBasic
Imports ADOX
Imports ADODB
Imports ADOR

Partial Public Class PLRepOut

  ' Version 8.0.0.110

  Private Sub UpdateUnionLinks(ByVal ReportID As Integer, ByRef OlToNewRepIDMap As Collection)
    ' This code assumes that report has been imported and is either all new
    ' inclusive entities or old entities that matched a union link
    Dim newrecset As ADOR.Recordset
    Dim SQLString As String

    ' -----
    If (Not GData.IsConnectionForSQLCE) Then
      SQLString = "SELECT id, entity_id FROM report_entity " & _
        " WHERE report_id = " & ReportID & " AND report_entity_type_id = " & enumRptEntityGroups.eUnionChildReport

      newrecset = GData.GetUpdateableRecordset(SQLString, "")
    Else
      newrecset = GData.GetUpdateableRecordsetForWholeTable("report_entity")
      newrecset.Filter = "report_id = " + ReportID.ToString + " AND report_entity_type_id = " + CStr(enumRptEntityGroups.eUnionChildReport)
    End If
    ' -----

    Dim mapnew As Integer
    With newrecset
      Do While Not (.EOF)
        mapnew = OlToNewRepIDMap.Item("R" & Math.Abs(.Fields("entity_id").Value))
        .Fields("entity_id").Value = mapnew
        .MoveNext()
      Loop
      .UpdateBatch()
    End With

    If newrecset.State = ADODB.ObjectStateEnum.adStateOpen Then
      newrecset.Close()
    End If
    newrecset = Nothing

  End Sub

  Private Function IsInCSVList(ByVal INCommaDelimitedString As String, ByVal SearchVal As String) As Boolean
    Dim StrArray As String()
    Dim Value As Object
    StrArray = VB.Split(INCommaDelimitedString, ",")
    For Each Value In StrArray
      If (SearchVal = VB.Trim(Value)) Then
        IsInCSVList = True
        Exit Function
      End If
    Next
  End Function
  ' -----
  Private Sub UpdateSubQueryLinks(ByVal ReportID As Integer, ByRef OlToNewRepIDMap As Collection)
    Dim newrecset As ADOR.Recordset
    Dim SQLString As String

    ' -----
    If (Not GData.IsConnectionForSQLCE) Then
      SQLString = "SELECT id, comparator FROM report_entity " & _
       " WHERE report_id = " & ReportID & " AND report_entity_type_id IN (" & enumRptEntityGroups.eFilter & ", " & enumRptEntityGroups.eAggFilter & ") AND operator_id IN (" & OperatorsThatNeedSubQueries & ")"

      newrecset = GData.GetUpdateableRecordset(SQLString, "")
    Else
      newrecset = GData.GetUpdateableRecordsetForWholeTable("report_entity")
      newrecset.Filter = "report_id = " + ReportID.ToString
    End If
    ' -----

    Dim newcmp As Integer
    With newrecset
      Do While Not (.EOF)
        If (GData.IsConnectionForSQLCE) Then
          ' CSV mapping in memory
          If (Not IsInCSVList(CStr(enumRptEntityGroups.eFilter) + ", " + CStr(enumRptEntityGroups.eAggFilter), MapNull(.Fields("report_entity_type_id"), ""))) Then
            GoTo skip
          End If

          If (Not IsInCSVList(OperatorsThatNeedSubQueries, MapNull(.Fields("operator_id"), ""))) Then
            GoTo skip
          End If
        End If

        newcmp = OlToNewRepIDMap.Item("R" & Math.Abs(CInt(.Fields("comparator").Value)))
        .Fields("comparator").Value = newcmp

skip:

        .MoveNext()
      Loop
      .UpdateBatch()
    End With

    If newrecset.State = ADODB.ObjectStateEnum.adStateOpen Then
      newrecset.Close()
    End If
    newrecset = Nothing
  End Sub

  Private Sub UpdateReportWithImportFileStamp(ByVal ReportID As Integer, ByVal ImportFileTimeStamp As DateTime)
    If (Not FeatureSupported(F_REPORT_IMPORTFILE_FILETIMESTAMP)) Then
      Exit Sub
    End If

    Dim newrecset As ADOR.Recordset
    Dim SQLString As String

    If (Not GData.IsConnectionForSQLCE) Then
      SQLString = "select * from report where id = " & ReportID
      newrecset = GData.GetUpdateableRecordset(SQLString, "")
    Else
      newrecset = GData.GetUpdateableRecordsetForWholeTable("report")
      newrecset.Filter = "id = " + ReportID.ToString
    End If


    With newrecset
      If (Not .BOF And Not .EOF) Then
        .Fields("importfile_filetimestamp").Value = ImportFileTimeStamp ' DateTime '
        .UpdateBatch()
      End If
    End With
    If newrecset.State = ADODB.ObjectStateEnum.adStateOpen Then
      newrecset.Close()
    End If
    newrecset = Nothing

  End Sub

  Private Function AssertVersionCompatability(ByVal RepVer As String) As Boolean
    ' Sets ObvoLor mode.  This tells the program what executables and what actions
    ' to take depending on the versions.
    ' Returns True when the version installed is newer than or just as recent
    ' as the report version.

    '8.0.0
    Dim parts As Object
    parts = Split(RepVer, ".")
    Dim BottomPart As Integer
    BottomPart = LBound(parts)
    Dim NewRepVer As String

    NewRepVer = Right("0" & parts(BottomPart), 2) & Right("0" & parts(BottomPart + 1), 2) & Right("0" & parts(BottomPart + 2), 2)

    If NewRepVer > ThisVersionExpanded Then
      ' The version of the installed plan on the machine is older than that of the plan being imported
      ' or upgraded.
      If MsgBox(GRES.PROMPT_OBVOLOR_ASSERTVERSIONCOMPAT(RepVer, ThisVersion), MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo, GRES.PROMPT_TITLE_OBVOLOR_ASSERTVERSIONCOMPAT) = MsgBoxResult.Yes Then
        AssertVersionCompatability = True
      End If
    Else
      AssertVersionCompatability = True
    End If

  End Function

  Private Sub AssertContainerProtected(ByVal CompanyName As String, ByRef rstContainer As ADOR.Recordset, ByVal CheckSum As Integer, ByVal ExportCreatedByCompany As String)
    Dim ContOwner As String
    Dim ContCreator As String
    Dim myHandShake As frmImportHandShake
    If (modCommonExtensionsII.IsInCollectionII(rstContainer.Fields, "prot_usage") And Not (rstContainer.BOF And rstContainer.EOF)) Then
      ContOwner = MapNull(rstContainer.Fields("prot_usage").Value, "")
      ContCreator = MapNull(rstContainer.Fields("prot_creator").Value, "")
      If ContOwner = CompanyName Then
        ' Do nothing - use combined.
      ElseIf ContOwner = "" Then
        ' Do nothing - use combined.
      ElseIf ContOwner = "S~T+A@-M^-P?" Then
        ' Do nothing - use combined.
      ElseIf ContCreator = CompanyName Then
        ' Do nothing - use combined.
      Else
        ' Prompt for PIN Code
        myHandShake = New frmImportHandShake()
        CentreFormOnScreen(myHandShake)
        With myHandShake
          .txtLicensedUser.Text = ContOwner
          .txtReceiver.Text = CompanyName
          .txtVendor.Text = ContCreator
          .ShowDialog()
          If .Cancelled Then
            myHandShake.Close()
            myHandShake = Nothing
            GLOB.ObvoLor.Errors("IMPORT_CANCELLED").RaiseMe(New Object() {ContOwner, ExportCreatedByCompany})
          ElseIf .txtPinCode.Text <> GetPinCode(ContCreator, CompanyName, ContOwner) Then
            myHandShake.Close()
            myHandShake = Nothing
            GLOB.ObvoLor.Errors("INVALID_HANDSHAKE_PIN").RaiseMe(New Object() {ContOwner, ExportCreatedByCompany})
          Else
            myHandShake.Close()
            myHandShake = Nothing
          End If
        End With
      End If

      '========
      If CheckSum <> CompanyCheckSum(ContOwner) Then
        GLOB.ObvoLor.Errors("CONTAINER_INTRUSION_DETECTED").RaiseMe()
      End If

    End If
  End Sub

  Private Function CompanyCheckSum(ByVal CompanyName As String) As Integer
    ' This function ASSUMES that the application will be running on windows XP or
    ' windows 2000 - so this needs to be translated accordingly.

    Dim CharCount As Integer
    Dim currentchar As Integer
    Dim AscCode As Integer

    Dim cmpnamlen As Integer

    cmpnamlen = Len(CompanyName)
    For CharCount = 1 To cmpnamlen
      currentchar = Asc(Mid(CompanyName, CharCount, 1))
      AscCode = AscCode + currentchar + (CharCount * 3)
    Next
    AscCode = AscCode + 67
    AscCode = (22 / 7) * AscCode

    CompanyCheckSum = AscCode

  End Function

  Private Function NewUsageOwnerNameStamp(ByVal ContainerID As Integer) As String
    If (uExpOptions.UseExportOptions = True) Then
      If (uExpOptions.UseNamedCompany) Then
        Return uExpOptions.UseNamedCompanyName
      ElseIf (uExpOptions.UseAnyoneImport) Then
        Return ""
      ElseIf (uExpOptions.UseAnyoneImportAndStamp) Then
        Return "S~T+A@-M^-P?"
      Else
        Return MapNull(GData.GetDataValue("SELECT prot_usage FROM [container] WHERE id = " & ContainerID), "")
      End If
    Else
      Return MapNull(GData.GetDataValue("SELECT prot_usage FROM [container] WHERE id = " & ContainerID), "")
    End If
  End Function

  Private Function NewProtectionStamp(ByVal ContainerID As Integer) As String
    If (uExpOptions.UseExportOptions = True) Then
      Return IIf(uExpOptions.HipeIPContainer, "0", "1") & IIf(uExpOptions.HipeIPExpression, "0", "1")
    Else
      Return MapNull(GData.GetDataValue("SELECT prot_stamp FROM [container] WHERE id = " & ContainerID), "")
    End If
  End Function

  Private Function NewIsContainerProtected(ByVal ContainerID As Integer) As Boolean
    Dim ApparantProtStamp As String
    ApparantProtStamp = NewProtectionStamp(ContainerID)
    Dim APS As String
    APS = ApparantProtStamp & "11" 'This adds a default character so that older containers that don't have enough characters will default to "not protected".
    NewIsContainerProtected = Not CBool(Mid(APS, 1, 1))
  End Function

  Private Function NewIsExpresssionProtected(ByVal ContainerID As Integer) As Boolean
    Dim ApparantProtStamp As String
    ApparantProtStamp = NewProtectionStamp(ContainerID)
    Dim APS As String
    APS = ApparantProtStamp & "11" 'This adds a default character so that older containers that don't have enough characters will default to "not protected".
    NewIsExpresssionProtected = Not CBool(Mid(APS, 2, 1))
  End Function

  Private Function NewCreatorNameStamp(ByVal ContainerID As Integer) As String
    If (uExpOptions.UseExportOptions) Then
      If (uExpOptions.CreatorOwnerShipChangeToNamed) Then
        NewCreatorNameStamp = uExpOptions.CreatorOwnerShipChangeName ' We would not have got here unless this name was something.
      ElseIf (uExpOptions.CreatorOwnerShipChangeToDestination) Then
        NewCreatorNameStamp = "S~T+A@-M^-P?" ' This company completely takes over the creator role.
      ElseIf (uExpOptions.CreatorOwnerShipRemove) Then
        NewCreatorNameStamp = ""
      ElseIf (uExpOptions.CreatorOwnerShipRetainCurrent) Then
        NewCreatorNameStamp = MapNull(GData.GetDataValue("SELECT prot_creator FROM [container] WHERE id = " & ContainerID), "")
      Else
        Err.Raise(vbObjectError, , GRES.ERROR_OBVOLOR_NEWCREATORNAMESTAMP)
      End If

    Else
      NewCreatorNameStamp = MapNull(GData.GetDataValue("SELECT prot_creator FROM [container] WHERE id = " & ContainerID), "")
    End If

  End Function


  Private Function NewOwnerCheckSum(ByVal ContainerID As Integer) As Integer
    NewOwnerCheckSum = CompanyCheckSum(NewUsageOwnerNameStamp(ContainerID))
  End Function

  Private Sub SafeKillTempFile(ByVal filename As String, Optional ByVal IgnoreErrors As Boolean = True)
    If (Len(filename) > 0) Then
      If (DoesFileExist(filename, False)) Then
        If (IgnoreErrors) Then
          On Error Resume Next
          DelFileExtended((filename))
          On Error GoTo 0
        Else
          DelFileExtended((filename))
        End If
      End If
    End If
  End Sub


  Private Sub DelFileExtended(ByVal filename As String)
    On Error GoTo ErrHand
    Kill(filename)
    Exit Sub
ErrHand:
    Dim errstr As String
    errstr = Err.Description
    Err.Raise(vbObjectError, "DelFileExtended", "An error occurred attempting to delete the file " & filename & vbCrLf & vbCrLf & "ERROR: " & errstr)
  End Sub

  Private Function UserSelectExportOptions(ByVal ContainerID As Integer, ByRef ReportName As String) As Boolean
    Dim stampForm As frmStamp
    stampForm = New frmStamp

    With stampForm
      .Text = .Text & GRES.FORMTITLE_OBVOLOR_USERSELEXPOPTIONS_FRMSTAMP(ReportName)

      .txtStampCompany.Text = NewUsageOwnerNameStamp(ContainerID)
      If (.txtStampCompany.Text = "S~T+A@-M^-P?") Then
        .optStampAnyone.Checked = True
      ElseIf (Len(.txtStampCompany.Text) > 0) Then
        .optStampCompany.Checked = True
      Else
        .optAnyone.Checked = True
      End If

      .chkHideContIP.CheckState = CType(IIf((NewIsContainerProtected(ContainerID)), System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked), System.Windows.Forms.CheckState)
      .chkHipeExprIP.CheckState = CType(IIf((NewIsExpresssionProtected(ContainerID)), System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked), System.Windows.Forms.CheckState)

      .optCreatorNoChange.Checked = True
      Dim NewCreatorName As String
      NewCreatorName = NewCreatorNameStamp(ContainerID)
      If (NewCreatorName = "") Then
        NewCreatorName = GRES.LABEL_OBVOLOR_USERSELEXPOPTIONS_NOCREATOR
      End If
      .optCreatorNoChange.Text = .optCreatorNoChange.Text & " [" & NewCreatorName & "]"

      .txtCreatorChange.Text = MyCompanyName()

      .ShowDialog()

      If (Not .Cancel) Then
        uExpOptions.UseExportOptions = True

        uExpOptions.UseAnyoneImport = .optAnyone.Checked
        uExpOptions.UseAnyoneImportAndStamp = .optStampAnyone.Checked
        uExpOptions.UseNamedCompany = .optStampCompany.Checked
        uExpOptions.UseNamedCompanyName = .txtStampCompany.Text


        uExpOptions.HipeIPContainer = (.chkHideContIP.CheckState = System.Windows.Forms.CheckState.Checked)
        uExpOptions.HipeIPExpression = (.chkHipeExprIP.CheckState = System.Windows.Forms.CheckState.Checked)

        uExpOptions.CreatorOwnerShipRetainCurrent = .optCreatorNoChange.Checked
        uExpOptions.CreatorOwnerShipRemove = .optCreatorRemove.Checked
        uExpOptions.CreatorOwnerShipChangeToNamed = .optCreatorChange.Checked
        uExpOptions.CreatorOwnerShipChangeName = .txtCreatorChange.Text

        uExpOptions.CreatorOwnerShipChangeToDestination = .optCreatorTakeover.Checked


        UserSelectExportOptions = True
      Else
        UserSelectExportOptions = False
      End If
    End With


    stampForm.Close()
    stampForm = Nothing
  End Function


  Private Function IsExporterCreator(ByVal ContainerID As Integer) As Boolean
    Dim CreatorCompanyName As String
    CreatorCompanyName = MapNull(GData.GetDataValue("SELECT prot_creator FROM [container] WHERE id = " & ContainerID), "")
    Dim exporterName As String
    exporterName = MyCompanyName()
    IsExporterCreator = (CreatorCompanyName = exporterName)
  End Function

  Private Function MyCompanyName() As String
    If (ExporterCompanyIdentifier = "") Then
      MyCompanyName = MapNull(GData.GetDataValue("SELECT name FROM [company]"), "")
    Else
      MyCompanyName = mstrExporterCompanyIdentifier
    End If
  End Function

  Private Function ContainerHasNoCreator(ByVal ContainerID As Integer) As Object
    Dim ContCreatorCompanyName As String
    ContCreatorCompanyName = VB.Trim(MapNull(GData.GetDataValue("SELECT prot_creator FROM [container] WHERE id = " & ContainerID), ""))
    ContainerHasNoCreator = (ContCreatorCompanyName = "")
  End Function

  Public Sub ExpandCAB(ByVal ExpandEXE As String, ByVal CAB As String, ByRef Destination As String)
    DoesFileExist(ExpandEXE, True)
    DoesFileExist(CAB, True)

    If (Right(Destination, 1) = "\") Then
      Destination = Left(Destination, Len(Destination) - 1)
    End If

    DoesFileExist(Destination & "\..", True)

    modCompress.Uncompress(ExpandEXE, CAB, Destination, True, "")
  End Sub



  Private Function GetPinCode(ByVal VendorName As String, ByVal ReceiverName As String, ByVal LicensedToName As String) As String
    ' This function ASSUMES that the application will be running on windows XP or
    ' windows 2000 - so this needs to be translated accordingly.

    Dim ColName As String
    ColName = VendorName & "<|<" & ReceiverName & LicensedToName

    Dim CharCount As Integer
    Dim currentchar As Integer
    Dim AscCode As Integer

    Dim colnamlen As Integer

    colnamlen = Len(ColName)
    ' Calculate the double offset encoding
    For CharCount = 1 To colnamlen
      currentchar = Asc(Mid(ColName, CharCount, 1))
      AscCode = AscCode + (currentchar * CharCount) + (CharCount * 94)
    Next

    GetPinCode = AscCode

  End Function

  Private Function IncludeFieldsUpToForReport(Optional ByVal MetabaseVersion As String = "") As String
    Dim GreatestMetabaseVersionPossibleForThisField As String
    If (MetabaseVersion = "5.0.0") Then
      'Alphabetic Order
      GreatestMetabaseVersionPossibleForThisField = "link_code"
    ElseIf (MetabaseVersion = "5.0.1") Then
      'Alphabetic Order
      GreatestMetabaseVersionPossibleForThisField = "link_code"
    ElseIf (MetabaseVersion = "6.0.0") Then
      'Alphabetic Order
      GreatestMetabaseVersionPossibleForThisField = "udf_chr_3"
    ElseIf (MetabaseVersion = "6.0.2") Then
      'Alphabetic Order
      GreatestMetabaseVersionPossibleForThisField = "udf_chr_3"
    ElseIf (MetabaseVersion = "6.4.0") Then
      'Alphabetic Order
      GreatestMetabaseVersionPossibleForThisField = "functional_guid"
    ElseIf (MetabaseVersion = "6.5.7") Then
      'Alphabetic Order
      GreatestMetabaseVersionPossibleForThisField = "etl_script_language"
    ElseIf (MetabaseVersion = "6.8.0") Then
      'Alphabetic Order
      GreatestMetabaseVersionPossibleForThisField = "importfile_filetimestamp"
    ElseIf (MetabaseVersion = "6.8.1") Then
      'Alphabetic Order
      GreatestMetabaseVersionPossibleForThisField = "importfile_filetimestamp"
    Else
      'Just choose a field name with no chance of ever being the first field parsed.
      GreatestMetabaseVersionPossibleForThisField = "__dummy_never_used_field_name__"
    End If
    IncludeFieldsUpToForReport = GreatestMetabaseVersionPossibleForThisField
  End Function

  Private Function IncludeFieldsUpToForContainer(Optional ByVal MetabaseVersion As String = "") As String
    Dim GreatestMetabaseVersionPossibleForThisField As String
    If (MetabaseVersion = "5.0.0") Then
      'Alphabetic Order
      GreatestMetabaseVersionPossibleForThisField = "system_code"
    ElseIf (MetabaseVersion = "6.0.0") Then
      'Alphabetic Order
      GreatestMetabaseVersionPossibleForThisField = "access_level"
    ElseIf (MetabaseVersion = "6.0.2") Then
      'Alphabetic Order
      GreatestMetabaseVersionPossibleForThisField = "access_level"
    ElseIf (MetabaseVersion = "6.4.0") Then
      'Alphabetic Order
      GreatestMetabaseVersionPossibleForThisField = "revision_number"
    ElseIf (MetabaseVersion = "6.5.7") Then
      'Alphabetic Order
      GreatestMetabaseVersionPossibleForThisField = "revision_number"
    ElseIf (MetabaseVersion = "6.8.0") Then
      'Alphabetic Order
      GreatestMetabaseVersionPossibleForThisField = "revision_number"
    ElseIf (MetabaseVersion = "6.8.1") Then
      'Alphabetic Order
      GreatestMetabaseVersionPossibleForThisField = "extra_int_5"
    Else
      'Just choose a field name with no chance of ever being the first field parsed.
      GreatestMetabaseVersionPossibleForThisField = "__dummy_never_used_field_name__"
    End If
    IncludeFieldsUpToForContainer = GreatestMetabaseVersionPossibleForThisField
  End Function
  Private Function IncludeFieldsUpToForRptEntity(Optional ByVal MetabaseVersion As String = "") As String
    Dim GreatestMetabaseVersionPossibleForThisField As String
    If (MetabaseVersion = "5.0.0") Then
      'Alphabetic Order
      GreatestMetabaseVersionPossibleForThisField = "filt_type"
    ElseIf (MetabaseVersion = "6.0.0") Then
      'Alphabetic Order
      GreatestMetabaseVersionPossibleForThisField = "ommit_in_group_by"
    ElseIf (MetabaseVersion = "6.0.2") Then
      'Alphabetic Order
      GreatestMetabaseVersionPossibleForThisField = "ommit_in_group_by"
    ElseIf (MetabaseVersion = "6.4.0") Then
      'Alphabetic Order
      GreatestMetabaseVersionPossibleForThisField = "ommit_in_group_by"
    ElseIf (MetabaseVersion = "6.5.7") Then
      'Alphabetic Order
      GreatestMetabaseVersionPossibleForThisField = "ommit_in_group_by"
    ElseIf (MetabaseVersion = "6.8.0") Then
      'Alphabetic Order
      GreatestMetabaseVersionPossibleForThisField = "ommit_in_group_by"
    ElseIf (MetabaseVersion = "6.8.1") Then
      'Alphabetic Order
      GreatestMetabaseVersionPossibleForThisField = "ommit_in_group_by"
    Else
      'Just choose a field name with no chance of ever being the first field parsed.
      GreatestMetabaseVersionPossibleForThisField = "__dummy_never_used_field_name__"
    End If
    IncludeFieldsUpToForRptEntity = GreatestMetabaseVersionPossibleForThisField
  End Function
  Private Function IncludeFieldsUpToForExpressions(Optional ByVal MetabaseVersion As String = "") As String
    Dim GreatestMetabaseVersionPossibleForThisField As String
    If (MetabaseVersion = "5.0.0") Then
      'Alphabetic Order
      GreatestMetabaseVersionPossibleForThisField = "lookup_type"
    ElseIf (MetabaseVersion = "6.0.0") Then
      'Alphabetic Order
      GreatestMetabaseVersionPossibleForThisField = "lookup_type"
    ElseIf (MetabaseVersion = "6.0.2") Then
      'Alphabetic Order
      GreatestMetabaseVersionPossibleForThisField = "lookup_type"
    ElseIf (MetabaseVersion = "6.4.0") Then
      'Alphabetic Order
      GreatestMetabaseVersionPossibleForThisField = "lookup_type"
    ElseIf (MetabaseVersion = "6.5.7") Then
      'Alphabetic Order
      GreatestMetabaseVersionPossibleForThisField = "lookup_type"
    ElseIf (MetabaseVersion = "6.8.0") Then
      'Alphabetic Order
      GreatestMetabaseVersionPossibleForThisField = "lookup_type"
    ElseIf (MetabaseVersion = "6.8.1") Then
      'Alphabetic Order
      GreatestMetabaseVersionPossibleForThisField = "lookup_type"
    Else
      'Just choose a field name with no chance of ever being the first field parsed.
      GreatestMetabaseVersionPossibleForThisField = "__dummy_never_used_field_name__"
    End If
    IncludeFieldsUpToForExpressions = GreatestMetabaseVersionPossibleForThisField
  End Function

  Public Function GetMetabaseVersion() As String
    If FeatureSupported(F_METABASE_VERSION) Then
      GetMetabaseVersion = MapNull(GData.GetDataValue("SELECT MAX([metabase_version]) FROM [master];"), "")
    Else
      Exit Function
    End If
  End Function

End Class
