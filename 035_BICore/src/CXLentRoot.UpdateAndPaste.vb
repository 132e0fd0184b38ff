' Saves edits made to the root object, accepts pasted groups, and opens the licence manager and
' the community download centre. Update first writes the underlying record. That is either the
' proxy and INI columns, which are also mirrored into application settings through
' GAPP.SaveSetting, or the branding row. It then copies any "ME."-prefixed fields into the
' object's own properties. Paste runs the clone inside a connection transaction and rolls it back
' if the clone raises. Both launcher routines check permissions before doing anything else.
Option Explicit On

Imports VB = Microsoft.VisualBasic

Imports PLLIB
Imports PLSERIAL
Imports ADOR

Partial Public Class CXLentRoot
	Implements IBrowsable,
             IAddChildren,
             IEditable,
             IDisplay,
             ICustomMethods,
             IPasteInto,
             IMessageboard,
             IPermissionCheck,
             ISnapChooseIcon,
     ISignalUI
	'
	'Probably will be moved to Module "Instance"
	'
	
	
	Private Sub IEditable_Update(ByVal Fields As Collection) Implements IEditable.Update

        Dim l_ID As Integer
        Dim i As Integer
        Dim SelectionIndex As Integer
        Dim chosenvalue As String
        Dim vVariant As Object
        Dim vString As String
        Dim PVSName As String

        Dim VS As Object


        ' Proxy and INI editing take precedence, and the branding path runs only when neither flag
        ' is set; the "ME." handling below runs in every case.
        If INIFileEdit Or ProxyEdit Then

            ' Each proxy value is looked up by its ID, and the matching description goes to
            ' settings while the record keeps the ID itself. An ID that is not found (FindFirst
            ' returns -1) changes neither. AccessType is read whether or not it was edited, unlike
            ' the two fields after it.
            If ProxyEdit Then


                'Chosen propoertiestring
                SelectionIndex = FindFirst(AccessTypeIDs, Fields("AccessType").value)

                'Check selection
                If SelectionIndex <> -1 Then

                    'No do as usual, get ids from the reference table
                    chosenvalue = AccessTypeDescs(SelectionIndex)

                    'Update the Registry settings
                    GAPP.SaveSetting("AccessType", chosenvalue, "Update")

                    'Save rest of Recordset as usual
                    RawData.Fields("AccessType").value = Fields("AccessType").value

                End If
                'Chosen propoertiestring
                If Fields.IsInEditsCollection("AccessAuthenticate") Then

                    ' Same lookup as AccessType, but done only when the field was actually edited.
                    SelectionIndex = FindFirst(AccessAuthOptionsIDs, Fields("AccessAuthenticate").value)

                    'Check selection
                    If SelectionIndex <> -1 Then

                        'No do as usual, get ids from the reference table
                        chosenvalue = AccessAuthOptionsDescs(SelectionIndex)

                        'Update the Registry settings
                        GAPP.SaveSetting("AccessAuthenticate", chosenvalue, "Update")

                        'Save rest of Recordset as usual
                        RawData.Fields("AccessAuthenticate").value = Fields("AccessAuthenticate").value

                    End If


                End If
                ' The proxy server name has no lookup table, so the raw text goes to both settings
                ' and record.
                If Fields.IsInEditsCollection("ProxyServer") Then

                    'Update the Registry settings
                    GAPP.SaveSetting("ProxyServer", Fields("ProxyServer").value, "Update")

                    'Save rest of Recordset as usual
                    RawData.Fields("ProxyServer").value = Fields("ProxyServer").value

                End If

            End If
            If INIFileEdit Then
                ' The whole INI file is read from disk into the record column, so the record holds
                ' the file as it stands at save time.
                RawData.Fields("INIFile").value = GetFileAsString(INIFile)
            End If

            ' One Update commits every column set above; without it the proxy and INI changes
            ' would stay only in the recordset.
            RawData.Update()


        ElseIf GSesh("BrandingEnabled") = True Then

            ' Outside INI and proxy editing, the record is the brand_config row that Refresh
            ' loads while branding is on. Only that row's own columns are written here: the
            ' "ME." settings are applied below, and a field the row lacks is passed over.
            Dim colRecordFields As New Collection
            For i = 1 To Fields.Count
                ' Fields starting "ME." are object settings rather than columns.
                ' IsInFieldsCollection drops names the recordset lacks, so the generic update is
                ' handed only real columns.
                If Left(Fields(i).Name, 3) <> "ME." AndAlso modCommonExtensionsII.IsInFieldsCollection(RawData, Fields(i).Name) Then colRecordFields.Add(Fields(i))
            Next

            If colRecordFields.Count > 0 Then
                ' The ID is kept because Refresh reloads the recordset; SSeek then moves back to
                ' the same row so the object stays on the edited record.
                l_ID = Me.ID

                msub_IEditable_Update(colRecordFields, Me, False, False, "", Nothing, True)

                Refresh()
                SSeek(l_ID)
            End If

        End If

        ' Now apply any changes to the SolutionSessions.ini file

        If Fields.IsInEditsCollection("ME.PastelCompany") Then
            ' PVSName gets a name derived from the new company path, or the incoming ME.PVSDBName
            ' value when the company is unchanged. vString holds the company value here but may be
            ' replaced in the next block.
            vString = Fields("ME.PastelCompany").value
            If Fields("ME.PastelCompany").value <> PastelCompany Then
                ' User has changed the company setting, so we have to update the PVSDBName
                'accordingly.
                PVSName = PVSNameDerivedFromPath(Fields("ME.PastelCompany").value)

            Else
                ' Has not been changed, so do nothing. This does not happen in Acc/C though
                PVSName = Fields("ME.PVSDBName").value
            End If

        End If

        ' With both fields edited, an unchanged company and a changed database name give PVSName =
        ' the new database name and vString = "Unknown", so PastelCompany becomes "Unknown". A
        ' changed company and an unchanged database name give PVSName derived from the new path
        ' and vString = the new company.
        If Fields.IsInEditsCollection("ME.PVSDBName") Then
            If Fields("ME.PVSDBName").value <> PVSDBName Then
                ' User has changed the dbname setting, so we have to update the Company 
                ' accordingly. This can be used in Acc/C when importing columns.
                vString = "Unknown"

            Else
                ' Has not been changed, so do nothing. This does not happen in Acc/C though
                vString = Fields("ME.PastelCompany").value
            End If

        End If

        ' The remaining "ME." fields are plain copies into properties, each applied only when
        ' edited.
        If Fields.IsInEditsCollection("ME.UsePervasiveServer") Then
            UsePervasiveServer = Fields("ME.UsePervasiveServer").value
        End If
        If Fields.IsInEditsCollection("ME.PervasiveServerName") Then
            PervasiveServerName = Fields("ME.PervasiveServerName").value
        End If

        If Fields.IsInEditsCollection("ME.PastelCompany") Then
            PastelCompany = vString
        End If
        ' These are assigned last, after both comparisons above have read the old PastelCompany
        ' and PVSDBName values.
        If Fields.IsInEditsCollection("ME.PVSDBName") Or Fields.IsInEditsCollection("ME.PastelCompany") Then
            PVSDBName = PVSName
        End If

        If Fields.IsInEditsCollection("ME.PastelDDFDefault") Then
            PastelDDFDefault = Fields("ME.PastelDDFDefault").value
        End If


        If Fields.IsInEditsCollection("ME.AutoConnectServer") Then
            AutoConnectServer = Fields("ME.AutoConnectServer").value
        End If
        If Fields.IsInEditsCollection("ME.AutoConnectCatalog") Then
            AutoConnectCatalog = Fields("ME.AutoConnectCatalog").value
        End If
        If Fields.IsInEditsCollection("ME.AutoConnectUser") Then
            AutoConnectUser = Fields("ME.AutoConnectUser").value
        End If
        If Fields.IsInEditsCollection("ME.AutoConnectPassword") Then
            AutoConnectPassword = Fields("ME.AutoConnectPassword").value
        End If


    End Sub
    Private Function IPasteInto_Paste(ByRef CopyInstructs As CCopyInstructions) As Object Implements IPasteInto.Paste
        Dim lTrans As Boolean

        On Error GoTo ErrorHandler

        ' The transaction opens before cloning so a failure part way through XCloneObject leaves
        ' no partial copy. lTrans records whether a rollback is due.
        GData.Connection.BeginTrans()
        lTrans = True

        IPasteInto_Paste = XCast.XCloneObject(CopyInstructs, Me, "", False)

        GData.Connection.CommitTrans()
        lTrans = False

        Exit Function

ErrorHandler:
        ' The error is pushed before the rollback so the rollback cannot overwrite Err; PopError
        ' then re-raises it to the caller.
        PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))

        ' lTrans is still False if BeginTrans itself failed, so no rollback is attempted on a
        ' transaction that never started.
        If lTrans Then GData.Connection.RollbackTrans()

        PopError(CError.RaiseActions.eRaiseAndClear)

    End Function

    Private Function IPasteInto_CanPasteThis(ByRef CopyInstructs As CCopyInstructions) As Boolean Implements IPasteInto.CanPasteThis

        ' Only a CXLentGroup clone is accepted, and every other copied object is refused.
        IPasteInto_CanPasteThis = (TypeOf CopyInstructs.ObjectClone Is CXLentGroup)

    End Function
    '
    '
    '
    Private Sub Serialise()

        Dim myMsgBoxResult As MsgBoxResult

        AssertPermissionCheck(New Object() {eSecuredActions.eIsAdministrator, eSecuredActions.eRemoteLicenseManagerAdmin}, -1)

        ' On Yes the licence manager is started and the main MDI form is closed, shutting the
        ' client; any other answer leaves everything as it was.
        myMsgBoxResult = GLOB.AXLentAdmin.AskYesNoQuestion("ASK_SHUT_CLIENT_4_LICENSE_MAN", Nothing, "")
        If myMsgBoxResult = MsgBoxResult.Yes Then
            LaunchLicenseManager()

            My.Forms.mdiMain.Close()

        End If

    End Sub

    Private Sub DownloadCentre()

        Dim broLCentre As frmIxsaNixAdmin
        Dim BrowsableObj As IBrowsable
        Dim myPLDownloader As PLDownloader

        AssertPermissionCheck(New Object() {eSecuredActions.eIsAdministrator, eSecuredActions.eCommunityDownloadCentre}, -1)

        PostMessage("Launching Community Download Centre Module")

        myPLDownloader = New PLDownloader
        BrowsableObj = myPLDownloader

        myPLDownloader.AppVersionEXE = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision

        myPLDownloader.AbsolutePathing = GSesh.Item("AbsolutePathing")
        myPLDownloader.TemplatePath = GSesh.Item("DefaultTemplatePath")

        If IsBICore() Then
            TrySetResourceCollection(myPLDownloader, CStringResfactory.jalleLixCoreDLLModule.ePLSERIAL)

            ' Resume Next makes each licensing and server lookup best-effort: a property that
            ' fails leaves that downloader setting unset and the rest still run. On Error GoTo 0
            ' below restores normal raising.
            On Error Resume Next

            myPLDownloader.OEMKey = GIntegrator.Licensing.IntegrationKey

            If GIntegrator.Licensing.UsesEvdaviaLicensing Then
                myPLDownloader.CompanyName = CStr(GSesh.Item("CompanyName"))
            Else
                myPLDownloader.CompanyName = GIntegrator.Licensing.RegisteredCompanyName
            End If

            myPLDownloader.HTTPServer = GIntegrator.FeatureSupport.CommunityPagesURL
            myPLDownloader.UpdateServer = GIntegrator.FeatureSupport.CommunityServer

            myPLDownloader.UpdateRepository = GSesh.Item("UpdateRepositoryPath")
            myPLDownloader.WebServicePage = GSesh.Item("BICommunityPage")
            myPLDownloader.ByPassAuthenticate = True

            On Error GoTo 0

        ElseIf IsEvdaviaDCS() Then
            ' Use the vendor's server

            myPLDownloader.HTTPServer = "http://www.bi-backoffice.example/BIBackOfficeService"
            ' In this branch the server addresses are fixed rather than taken from GIntegrator.
            ' When neither branch applies, the downloader keeps only the version and path
            ' settings.
            myPLDownloader.UpdateServer = "www.bi-backoffice.example"

            myPLDownloader.UpdateRepository = GSesh.Item("UpdateRepositoryPath")
            myPLDownloader.WebServicePage = GSesh.Item("BICommunityPage")
            myPLDownloader.ByPassAuthenticate = True

        End If

        ' Connection string and INI name are set on the cast details before Refresh, so the
        ' refresh runs with this connection and INI file.
        With UpgradeSupport.PLLIBICast_definst.CastXSnapDetails(BrowsableObj)
            .ConnectionString = SVDConn("")
            .INIFile = GAPP.ININame
        End With

        BrowsableObj.Refresh()

        ' The downloader is shown as a snap-in inside the generic browser form. The local
        ' reference is dropped after Show, leaving the form open.
        broLCentre = goIxsaNixFactory.GetIxsaNixBrowser(BrowsableObj, frmIxsaNixAdmin.enumModes.eSnapIn, -1, -1, -1, "", "", False, -1, False)
        broLCentre.Show()
        broLCentre = Nothing

        ' The empty message clears the status posted at the start.
        PostMessage("")

    End Sub

End Class
