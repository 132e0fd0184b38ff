''' <summary>
''' Lets the user pick one catalog on an OLAP server. Each pass builds a catalog schema query over
''' the msolap provider, using the session's default timeout, and shows the CATALOG_NAME column in a
''' single-choice lookup. A pick returns the trimmed name. A cancel asks whether to retry, and a yes
''' rebuilds the query and shows the lookup again. A no, or a server with no catalogs, ends the
''' function without setting its result.
''' </summary>
Module modOLAPDB

    Public Function UserSelectOLAPDB(ByVal Server As String) As String
        Dim objSchema As CXLentSchema
        Dim objBrowse As PLLIB.IBrowsable
        Dim varChoice

        While True
            objSchema = New CXLentSchema

            objBrowse = objSchema
            With objSchema
                .ConnectionString = "DATA SOURCE=" & Server & ";Provider=msolap;"
                .CommandTimeout = GSesh("SQLExecTimeoutDefault")
                .SchemaType = CXLentSchema.eSchemaType.eCatalogs
            End With
            objBrowse.Refresh()

            If Not objBrowse.EOF Then
                varChoice = UserSelectMultiple(objBrowse, False, 1, "Select Catalog", New Object() {"CATALOG_NAME"}, Nothing, My.Forms.mdiMain, 0, "", New Object() {6000, 4000, 2000, 1200, 1200, 1200}, "[Null]", "", modPLGUI.LookupButtonMode.eLookupCombo, -1, -1, "Name", False, False, Nothing, Nothing, False, -1, Nothing)
                If IsArray(varChoice) Then
                    varChoice = Trim(varChoice(0))
                    UserSelectOLAPDB = varChoice
                ElseIf GLOB.AXLentAdmin.AskYesNoQuestion("RETRY_SPECIFY_CATALOG", Nothing, "") = vbYes Then
                    Continue While
                Else
                    Exit While
                End If

            End If

            Exit While
        End While


    End Function

End Module
