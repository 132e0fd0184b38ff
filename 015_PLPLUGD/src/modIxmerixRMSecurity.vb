''' <summary>
''' Reads role-based permissions for a login by joining role assignments to access entries and
''' returns recordsets or highest access modes. The SQL text is chosen by gblnUsingSQLServerSVD:
''' CAST and + for SQL Server, otherwise CSTR and &amp;. The Optimistic flag decides whether the
''' matrices list Revoke or Grant entries. IsOptimisticRoleFunc and IsOptimisticRoleObj report
''' whether the highest role mode is ExplicitRevoke.
''' </summary>
Module modIxmerixRMSecurity
    ''' <summary>
    ''' Selects which role columns the highest-access queries read.
    ''' </summary>
    Enum eGUITool
        ReporManager = 1
        AdministratorTool = 2
    End Enum
    ''' <summary>
    ''' Shortcut for GetOCEMatrix with the Report object type.
    ''' </summary>
    Function GetReportPermissionMatrix(ByVal LoginID As Integer, ByVal Optimistic As Boolean) As ADOR.Recordset
        GetReportPermissionMatrix = GetOCEMatrix(LoginID, eMetaDataObjectType.Report, Optimistic)
    End Function
    ''' <summary>
    ''' Returns one aclid per matching access entry, built as object id, a dot, and function id; for
    ''' example, object 12 with function 3 gives '12.3'. Optimistic True keeps Revoke entries, and
    ''' False keeps Grant entries. LoginID and ObjectTypeID are concatenated as numbers into the
    ''' SQL.
    ''' </summary>
    Function GetOCEMatrix(ByVal LoginID As Integer, ByVal ObjectTypeID As eMetaDataObjectType, ByVal Optimistic As Boolean) As ADOR.Recordset
        Dim rsTemp As ADOR.Recordset
        Dim strSQL As String
        If gblnUsingSQLServerSVD Then
            ' Each id is cast to VARCHAR before joining with +, since + on two numbers would add
            ' them.
            strSQL = "SELECT (CAST(acl.object_id AS VARCHAR(100)) + '.' + CAST(acl.function_id AS VARCHAR(100))) AS aclid " & vbCrLf & _
                    "FROM ((ace " & vbCrLf & _
                    "INNER JOIN acl ON ace.acl_id = acl.id) " & vbCrLf & _
                    "INNER JOIN role_assign ON ace.role_id = role_assign.role_id) " & vbCrLf & _
                    "INNER JOIN accesor ON role_assign.accesor_id = accesor.id " & vbCrLf & _
                    "WHERE role_assign.accesor_id = " & LoginID & vbCrLf & _
                    "AND acl.object_type_id = " & ObjectTypeID & vbCrLf & _
                    "AND acl.restrictive = " & IIf(Optimistic, eRestrictiveStatus.Revoke, eRestrictiveStatus.Grant)
        Else
            ' Same query, using CSTR and & concatenation for the other database.
            strSQL = "SELECT CSTR(acl.object_id & '.' & acl.function_id) AS aclid " & vbCrLf & _
                    "FROM ((ace " & vbCrLf & _
                    "INNER JOIN acl ON ace.acl_id = acl.id) " & vbCrLf & _
                    "INNER JOIN role_assign ON ace.role_id = role_assign.role_id) " & vbCrLf & _
                    "INNER JOIN accesor ON role_assign.accesor_id = accesor.id " & vbCrLf & _
                    "WHERE role_assign.accesor_id = " & LoginID & vbCrLf & _
                    "AND acl.object_type_id = " & ObjectTypeID & vbCrLf & _
                    "AND acl.restrictive = " & IIf(Optimistic, eRestrictiveStatus.Revoke, eRestrictiveStatus.Grant)
        End If

        ' The recordset is returned whatever its state.
        rsTemp = GData.GetDataRecordset(strSQL)
        If rsTemp.State = ADOR.ObjectStateEnum.adStateOpen Then
            'do nothing
        End If

        GetOCEMatrix = rsTemp
        rsTemp = Nothing
    End Function
    ''' <summary>
    ''' Function-level counterpart of GetOCEMatrix: it reads fce and fcl and returns each function
    ''' id as text in fclid, with the same Revoke or Grant choice made by Optimistic.
    ''' </summary>
    Function GetFCEMatrix(ByVal LoginID As Integer, ByVal ObjectTypeID As eMetaDataObjectType, ByVal Optimistic As Boolean) As ADOR.Recordset
        Dim rsTemp As ADOR.Recordset
        Dim strSQL As String
        If gblnUsingSQLServerSVD Then
            strSQL = "SELECT CAST(fcl.function_id AS VARCHAR(100)) AS fclid " & vbCrLf & _
                "FROM ((fce " & vbCrLf & _
                "INNER JOIN fcl ON fce.fcl_id = fcl.id) " & vbCrLf & _
                "INNER JOIN role_assign ON fce.role_id = role_assign.role_id) " & vbCrLf & _
                "INNER JOIN accesor ON role_assign.accesor_id = accesor.id " & vbCrLf & _
                "WHERE role_assign.accesor_id = " & LoginID & vbCrLf & _
                "AND fcl.object_type_id = " & ObjectTypeID & vbCrLf & _
                "AND fcl.restrictive = " & IIf(Optimistic, eRestrictiveStatus.Revoke, eRestrictiveStatus.Grant)
        Else
            strSQL = "SELECT CSTR(fcl.function_id) AS fclid " & vbCrLf & _
                "FROM ((fce " & vbCrLf & _
                "INNER JOIN fcl ON fce.fcl_id = fcl.id) " & vbCrLf & _
                "INNER JOIN role_assign ON fce.role_id = role_assign.role_id) " & vbCrLf & _
                "INNER JOIN accesor ON role_assign.accesor_id = accesor.id " & vbCrLf & _
                "WHERE role_assign.accesor_id = " & LoginID & vbCrLf & _
                "AND fcl.object_type_id = " & ObjectTypeID & vbCrLf & _
                "AND fcl.restrictive = " & IIf(Optimistic, eRestrictiveStatus.Revoke, eRestrictiveStatus.Grant)
        End If

        rsTemp = GData.GetDataRecordset(strSQL)
        If rsTemp.State = ADOR.ObjectStateEnum.adStateOpen Then
            'do nothing
        End If

        GetFCEMatrix = rsTemp
        rsTemp = Nothing
    End Function
    ''' <summary>
    ''' Returns the largest access mode over all roles assigned to the login. It reads
    ''' role.access_mode for the report tool and role.admint_access_mode for the administrator tool.
    ''' </summary>
    Function GetHighestRoleFuncAccessType(ByVal LoginID As Integer, ByVal eTool As eGUITool) As eAccessMode
        Dim strSQL As String
        Dim varTemp As Object

        ' MAX over the joined rows yields a single value, or NULL when the login has no role
        ' assignments.
        strSQL = "SELECT MAX(" & Switch(eTool = eGUITool.ReporManager, "role.access_mode", eTool = eGUITool.AdministratorTool, "role.admint_access_mode") & ") " & vbCrLf & _
                 "FROM (role_assign " & vbCrLf & _
                 "INNER JOIN role ON role_Assign.role_id = role.id)" & vbCrLf & _
                 "INNER JOIN accesor ON role_assign.accesor_id = accesor.id " & vbCrLf & _
                 "WHERE role_assign.accesor_id = " & LoginID & vbCrLf

        varTemp = GData.GetDataValue(strSQL)

        ' With no roles the query gives NULL, which falls back to ExplicitGrant.
        If Not IsDBNull(varTemp) Then
            GetHighestRoleFuncAccessType = CInt(varTemp)
        Else
            GetHighestRoleFuncAccessType = eAccessMode.ExplicitGrant
        End If

    End Function
    ''' <summary>
    ''' Same as GetHighestRoleFuncAccessType, but reads object_access_mode or
    ''' admint_object_access_mode.
    ''' </summary>
    Function GetHighestRoleObjectAccessType(ByVal LoginID As Integer, ByVal eTool As eGUITool) As eAccessMode
        Dim strSQL As String
        Dim varTemp As Object

        strSQL = "SELECT MAX(" & Switch(eTool = eGUITool.ReporManager, "object_access_mode", eTool = eGUITool.AdministratorTool, "admint_object_access_mode") & ") " & vbCrLf & _
                 "FROM (role_assign " & vbCrLf & _
                 "INNER JOIN role ON role_Assign.role_id = role.id)" & vbCrLf & _
                 "INNER JOIN accesor ON role_assign.accesor_id = accesor.id " & vbCrLf & _
                 "WHERE role_assign.accesor_id = " & LoginID & vbCrLf

        varTemp = GData.GetDataValue(strSQL)

        If Not IsDBNull(varTemp) Then
            GetHighestRoleObjectAccessType = CInt(varTemp)
        Else
            GetHighestRoleObjectAccessType = eAccessMode.ExplicitGrant
        End If

    End Function
    ''' <summary>
    ''' True only when the highest role function mode is ExplicitRevoke. With no roles, the
    ''' ExplicitGrant fallback gives False.
    ''' </summary>
    Public Function IsOptimisticRoleFunc(ByVal LoginID As Integer, ByVal Tool As eGUITool) As Boolean
        Dim eTemp As eAccessMode
        eTemp = GetHighestRoleFuncAccessType(LoginID, Tool)
        Return (eTemp = eAccessMode.ExplicitRevoke)
    End Function
    ''' <summary>
    ''' Object-level counterpart: with no roles, the ExplicitGrant default makes this False.
    ''' </summary>
    Public Function IsOptimisticRoleObj(ByVal LoginID As Integer, ByVal Tool As eGUITool) As Boolean
        Dim eTemp As eAccessMode
        eTemp = GetHighestRoleObjectAccessType(LoginID, Tool)
        Return (eTemp = eAccessMode.ExplicitRevoke)
    End Function
End Module
