' Describes the kinds of report expression a container can offer, and creates and inspects
' expressions. The three Supported functions return parallel arrays in the same order, so the ID
' at an index matches the short and long labels at that index. GetExprLookupSQL and
' CreateExpressionSingle both call Refresh on a CXLentExpr through IBrowsable before using it.
' GetPassThroughVariableList scans SQL text for @name@ parameters.
Option Explicit
Module modIxsaNixExpr
    ''' <summary>
    ''' CreateExpressionSingle writes these numeric values into the is_raw_field column, so changing
    ''' them changes what stored rows mean. Note that eSQLExpr is 0 and eRawField is 1.
    ''' </summary>
    Public Enum eExpressionTypes
        eRawField = 1
        eSQLExpr = 0
        eExcelExpr = 2
        ePassThroughParam = 3
    End Enum

    'The following determine the user interface only, we need to support all expression types
    'which were supported previously for any container type for saved reports backwards compatability purposes
    Public Function SupportedExprTypeIDs(Optional ByVal ContType As CXLentContainer.eContainerTypes = -1) As Integer()
        ' The default of -1 matches neither container type, so a call without an argument yields
        ' all four types. The order here must match the label order in the two description
        ' functions.
        If ContType = CXLentContainer.eContainerTypes.eStoredProc Or ContType = CXLentContainer.eContainerTypes.eSQLQuery Then
            SupportedExprTypeIDs = New Integer() {eExpressionTypes.eRawField, eExpressionTypes.ePassThroughParam}
        Else
            SupportedExprTypeIDs = New Integer() {eExpressionTypes.eRawField, eExpressionTypes.eSQLExpr, eExpressionTypes.eExcelExpr, eExpressionTypes.ePassThroughParam}
        End If
    End Function

    ''' <summary>
    ''' Labels come from GetLabel by key and line up index for index with SupportedExprTypeIDs for
    ''' the same ContType.
    ''' </summary>
    Public Function SupportedExprTypeDescs(Optional ByVal ContType As CXLentContainer.eContainerTypes = -1) As String()
        With GLOB.AXLentAdmin
            If ContType = CXLentContainer.eContainerTypes.eStoredProc Or ContType = CXLentContainer.eContainerTypes.eSQLQuery Then
                SupportedExprTypeDescs = New String() {.GetLabel("OBJ_DATA_FIELD", Nothing), .GetLabel("OBJ_PASS_TH_VAR", Nothing)}
            Else
                SupportedExprTypeDescs = New String() {.GetLabel("OBJ_DATA_FIELD", Nothing), .GetLabel("OBJ_SQL_EXPR", Nothing), .GetLabel("OBJ_XL_FORMULA", Nothing), .GetLabel("OBJ_PASS_TH_VAR", Nothing)}
            End If
        End With
    End Function

    ''' <summary>
    ''' Uses the same branching and order as SupportedExprTypeDescs, but with the detailed label
    ''' keys ending in _DET.
    ''' </summary>
    Public Function SupportedExprTypeDescsLong(Optional ByVal ContType As CXLentContainer.eContainerTypes = -1) As String()
        With GLOB.AXLentAdmin
            If ContType = CXLentContainer.eContainerTypes.eStoredProc Or ContType = CXLentContainer.eContainerTypes.eSQLQuery Then
                SupportedExprTypeDescsLong = New String() {.GetLabel("OBJ_DATA_FIELD_DET", Nothing), .GetLabel("OBJ_PASS_TH_VAR_DET", Nothing)}
            Else
                SupportedExprTypeDescsLong = New String() {.GetLabel("OBJ_DATA_FIELD_DET", Nothing), .GetLabel("OBJ_SQL_EXPR_DET", Nothing), .GetLabel("OBJ_XL_FORMULA_DET", Nothing), .GetLabel("OBJ_PASS_TH_VAR_DET", Nothing)}
            End If
        End With
    End Function


    Public Function GetExprLookupSQL(ExprID As String, ConTypID As Integer) As String
        Dim MyExpr As New CXLentExpr

        ' ThisID is set before Refresh is called through the IBrowsable cast, and only after that
        ' is LookupSQLBaseTable asked for SQL for the container type.
        MyExpr.ThisID = ExprID
        UpgradeSupport.PLLIBICast_definst.CastXBrowsable(MyExpr).Refresh()
        GetExprLookupSQL = MyExpr.LookupSQLBaseTable(ConTypID)
        MyExpr = Nothing
    End Function

    Function CreateExpressionSingle(ByVal ContainerID As Integer, _
                                    ByVal Name As String, _
                                    ByVal Source As String, _
                                    ByVal eExprTye As eExpressionTypes, _
                                    Optional ByVal CanDisplay As Boolean = True, _
                                    Optional ByVal CanFilter As Boolean = True, _
                                    Optional ByVal CanSort As Boolean = True, _
                                    Optional ByVal CanDropDown As Boolean = True, _
                                    Optional ByVal CanGroup As Boolean = True, _
                                    Optional ByVal CanAggregate As Boolean = True, _
                                    Optional ByVal LookupType As Integer = 0, _
                                    Optional ByVal LookupText As String = "", _
                                    Optional ByVal InputMask As String = "") As Object

        Dim NewExpr As New CXLentExpr
        Dim NewExprBrowsable As PLLIB.IBrowsable
        Dim ExprIDs
        Dim MyExprRS As ADOR.Recordset

        ' Container is assigned before Refresh, and the new row is added to the recordset taken
        ' from RawData after Refresh.
        NewExpr.Container = ContainerID
        NewExprBrowsable = NewExpr
        NewExprBrowsable.Refresh()
        MyExprRS = NewExprBrowsable.RawData
        With MyExprRS
            .AddNew()
            .Fields("Name").Value = Name
            .Fields("container_id").Value = ContainerID
            .Fields("Source").Value = Source
            ' The data type is stored as adVarChar whatever Source contains.
            .Fields("adtype").Value = ADODB.DataTypeEnum.adVarChar
            .Fields("use_display").Value = CanDisplay
            .Fields("use_filter").Value = CanFilter
            .Fields("use_group").Value = CanGroup
            .Fields("use_sort").Value = CanSort
            .Fields("use_aggregate").Value = CanAggregate
            .Fields("use_dropdown").Value = CanDropDown
            .Fields("input_mask").Value = InputMask
            ' The enum value is written here; for example, ePassThroughParam stores 3.
            .Fields("is_raw_field").Value = eExprTye
            .Fields("lookup_type").Value = LookupType
            .Fields("Lookup").Value = LookupText
            .Update()
            ' ExprIDs is a fresh local, so IsArray is false and this creates a one-element array.
            ' The caller gets that array holding the ID read after Update.
            If IsArray(ExprIDs) Then ReDim Preserve ExprIDs(UBound(ExprIDs) + 1) Else ReDim ExprIDs(0)
            ExprIDs(UBound(ExprIDs)) = .Fields("ID").Value
        End With

        MyExprRS = Nothing
        NewExpr = Nothing
        NewExprBrowsable = Nothing
        CreateExpressionSingle = ExprIDs
    End Function

    Public Function GetPassThroughVariableList(ByVal SQL As String, ByRef VarCount As Integer, Optional ByVal ReturnArray As Boolean = False) As Object
        Dim VarList As String
        Dim TempCriteria As String
        Dim StartPos As Integer
        Dim EndPos As Integer
        Dim Param As String

        TempCriteria = SQL
        VarCount = 0
        ' Parameters are written as @name@, and the names returned keep both @ signs.
        StartPos = InStr(TempCriteria, "@")
        Do While StartPos > 0
            EndPos = InStr(StartPos + 1, TempCriteria, "@")
            ' A pair counts only if a closing @ exists with at least one character between the
            ' two. For @@ or a lone trailing @, the scan moves one character past the opening @.
            If EndPos > 0 And (EndPos - StartPos > 1) Then
                Param = Mid(TempCriteria, StartPos, EndPos - StartPos + 1)
                ' A candidate containing a space is rejected. For example, in 'a@b and @P@' the
                ' text '@b and @' fails, the scan restarts after the first @, and '@P@' is then
                ' found.
                If InStr(Param, " ") = 0 Then
                    TempCriteria = Mid(TempCriteria, EndPos + 1)
                    ' do not allow same parameter twice
                    If Not InStr(VarList, Param) > 0 Then
                        If VarList <> "" Then VarList = VarList & "|~~~|"
                        VarList = VarList & Param
                        ' Only count once in param
                        VarCount = VarCount + 1
                    End If
                Else
                    TempCriteria = Mid(TempCriteria, StartPos + 1)
                End If
            Else
                TempCriteria = Mid(TempCriteria, StartPos + 1)
            End If
            StartPos = InStr(TempCriteria, "@")
        Loop

        ' Names are joined internally with |~~~|. The caller gets either an array split on that
        ' separator (empty when there are none) or a list such as '@From@, @To@'.
        If ReturnArray Then
            If VarList = "" Then
                GetPassThroughVariableList = New String() {}
            Else
                GetPassThroughVariableList = Split(VarList, "|~~~|")
            End If
        Else
            GetPassThroughVariableList = Replace(VarList, "|~~~|", ", ")
        End If
    End Function
End Module
