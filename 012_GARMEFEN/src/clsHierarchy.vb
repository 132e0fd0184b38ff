' Maps rows of an account hierarchy table onto objects through the CDataEntity base, where each
' row carries a code, name, level, parent id and leaf flag and belongs to one hierarchy id.
' SetFieldPropertyMappings ties columns to properties, and the list helpers pass property/value
' pairs to the base GetSearchedListOf. Parent links are followed by loading a fresh object for
' each step. Several methods instead build raw SQL that self-joins the table up to seven times to
' see a leaf's ancestors. ALAccountCodes narrows listing to leaves, and ALHierarchySorter orders
' lists of these objects by ID, code or name.
Option Strict Off
Option Explicit On
Imports FENVELIN

Public Class ALHierarchy
    Inherits CDataEntity

#Region "Declarations"
#Region "Private Declarations"
    Private mlngParentID As Long
    Private mlngLevel As Long
    Private mstrCode As String
    Private mstrName As String
    Private mblnIsLeafLevel As Boolean
    Private mlngHierarchyId As Long
    Private mlngCompanyId As Long
    Private mstrFinancialCategoryCode As String
    Private mstrFinancialCategoryDesc As String
    Private mlngLayoutCode As Long
    ''' <summary>
    ''' Per-ancestor codes, filled only on objects built by GetListOfLeavesWithCategories; the array
    ''' starts with one empty slot and grows through SetAssignedCategory.
    ''' </summary>
    Private mstrAssignedLevel(0) As String
    Private mstrAssignedLevelDesc(0) As String
    ''' <summary>
    ''' Table used by CountMappedLeaves; the other raw SQL in this class names accounthierarchy
    ''' directly.
    ''' </summary>
    Private mstrTableName As String
#End Region
#End Region

#Region "Constructor/Destructor"
    ''' <summary>
    ''' Binds to the accounthierarchy table with id as key column; the hierarchy id only scopes
    ''' searches and new instances, and no row is loaded here.
    ''' </summary>
    Public Sub New(ByVal ConnectionString As String, ByVal HierarchyID As Long)
        MyBase.new("accounthierarchy", "id", "ID", ConnectionString, True)
        mstrName = ""
        mstrTableName = "accounthierarchy"
        Me.HierarchyId = HierarchyID
    End Sub

    Public Sub New(ByVal ConnectionString As String, ByVal HierarchyName As String)
        MyBase.new("accounthierarchy", "id", "ID", ConnectionString, True)
        mstrName = ""
        mstrTableName = "accounthierarchy"
        Dim mData As New FENVELIN.CData(ConnectionString)
        ' Resolves the hierarchy id by name from the separate hierarchy table, doubling single
        ' quotes so a name containing a quote stays inside the SQL literal.
        Dim lID As Long = mData.ExecuteScalar("SELECT id FROM hierarchy WHERE name = '" & Replace(HierarchyName, "'", "''") & "'")
        HierarchyId = lID
        mData.DisConnect()
    End Sub
    ''' <summary>
    ''' Same as the id constructor but maps to BaseTable; of the raw queries, only CountMappedLeaves
    ''' follows this table.
    ''' </summary>
    Public Sub New(ByVal ConnectionString As String, ByVal HierarchyID As Long, ByVal BaseTable As String)
        MyBase.new(BaseTable, "id", "ID", ConnectionString, True)
        mstrName = ""
        mstrTableName = BaseTable
        Me.HierarchyId = HierarchyID
    End Sub
#End Region

#Region "public props"
    Public Property IsLeafLevel() As Boolean
        Get
            Return mblnIsLeafLevel
        End Get
        Set(ByVal Value As Boolean)
            mblnIsLeafLevel = Value
        End Set
    End Property

    Public Property ParentId() As Long
        Get
            Return mlngParentID
        End Get
        Set(ByVal Value As Long)
            mlngParentID = Value
        End Set
    End Property

    Public Property HierarchyId() As Long
        Get
            Return mlngHierarchyId
        End Get
        Set(ByVal Value As Long)
            mlngHierarchyId = Value
        End Set
    End Property

    Public Property CompanyId() As Long
        Get
            Return mlngCompanyId
        End Get
        Set(ByVal Value As Long)
            mlngCompanyId = Value
        End Set
    End Property

    Public Property Level() As Long
        Get
            Return mlngLevel
        End Get
        Set(ByVal Value As Long)
            mlngLevel = Value
        End Set
    End Property

    Public Property Code() As String
        Get
            Return mstrCode
        End Get
        Set(ByVal Value As String)
            mstrCode = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return mstrName
        End Get
        Set(ByVal Value As String)
            mstrName = Value
        End Set
    End Property

    ''' <summary>
    ''' Example: Code "4000" and Name "Sales" give "4000 - Sales".
    ''' </summary>
    Public ReadOnly Property CodeAndName() As String
        Get
            CodeAndName = mstrCode & " - " & mstrName
        End Get
    End Property

    Public Property FinancialCategoryCode() As String
        Get
            Return mstrFinancialCategoryCode
        End Get
        Set(ByVal Value As String)
            mstrFinancialCategoryCode = Value
        End Set
    End Property

    Public Property FinancialCategoryDesc() As String
        Get
            Return mstrFinancialCategoryDesc
        End Get
        Set(ByVal Value As String)
            mstrFinancialCategoryDesc = Value
        End Set
    End Property

    Public Property LayoutCode() As Long
        Get
            Return mlngLayoutCode
        End Get
        Set(ByVal Value As Long)
            mlngLayoutCode = Value
        End Set
    End Property

    Public Property Parent() As ALHierarchy
        'Function returns parent object
        Get
            ' Each read makes a new object in the same hierarchy and loads ParentId into it, so
            ' repeated reads query the database again.
            Dim mParentAccountCode As New ALHierarchy(MyBase.ConnectionString, Me.HierarchyId)
            mParentAccountCode.GetByID(ParentId)
            Return mParentAccountCode
        End Get
        Set(ByVal Value As ALHierarchy)
            ' Clearing detaches the row and resets Level to 0; setting places it one below the
            ' parent, e.g. a parent with Level 3 gives this row Level 2.
            If Value Is Nothing Then
                ParentId = 0
                Level = 0
            Else
                ParentId = Value.ID
                Level = Value.Level - 1
            End If
        End Set
    End Property

#End Region

#Region "Children Functions"

    ''' <summary>
    ''' Leaves across every hierarchy, since no HierarchyId pair is added; each criteria column
    ''' holds a property name in row 0 and its value in row 1.
    ''' </summary>
    Public Function GetListOfLeaves() As System.Collections.ArrayList
        Dim searchCriteria(1, 0) As Object
        searchCriteria(0, 0) = "IsLeafLevel"
        searchCriteria(1, 0) = 1
        Return GetSearchedListOf(searchCriteria)
    End Function

    ''' <summary>
    ''' Filters by the argument, not by this object's own HierarchyId.
    ''' </summary>
    Public Function GetListOfLeaves(ByVal HierarchyID As Long) As System.Collections.ArrayList
        Dim searchCriteria(1, 1) As Object
        searchCriteria(0, 0) = "IsLeafLevel"
        searchCriteria(1, 0) = 1
        searchCriteria(0, 1) = "HierarchyId"
        searchCriteria(1, 1) = HierarchyID
        Return GetSearchedListOf(searchCriteria)
    End Function

    ''' <summary>
    ''' Leaves in this object's hierarchy whose ParentId is 0, i.e. not yet placed under a parent.
    ''' </summary>
    Public Function GetListOfUnassignedLeaves() As System.Collections.ArrayList
        Dim searchCriteria(1, 2) As Object
        searchCriteria(0, 0) = "IsLeafLevel"
        searchCriteria(1, 0) = 1
        searchCriteria(0, 1) = "ParentId"
        searchCriteria(1, 1) = 0
        searchCriteria(0, 2) = "HierarchyId"
        searchCriteria(1, 2) = Me.HierarchyId
        Return GetSearchedListOf(searchCriteria)
    End Function

    Public Overrides Sub AddChild(ByVal obj As Object)
        'no children
    End Sub

    Public Overrides Function GetNewInstance() As Object
        ' New instances inherit the connection string and hierarchy id so their own searches stay
        ' scoped to the same hierarchy.
        Return New ALHierarchy(MyBase.ConnectionString, Me.HierarchyId)
    End Function

    Protected Overrides Sub SetChildObjectExposers()
        'no children
    End Sub

    ''' <summary>
    ''' The numeric isleaf column is mapped onto the Boolean IsLeafLevel, which is why the leaf
    ''' searches pass 1 as the value; the property names registered here are the ones the search
    ''' criteria use.
    ''' </summary>
    Protected Overrides Sub SetFieldPropertyMappings()
        MyBase.AddFieldPropertyMap("hierarchy_id", "HierarchyId", CData.SQLFormatEnum.cdNumeric)
        MyBase.AddFieldPropertyMap("name", "Name", CData.SQLFormatEnum.cdString)
        MyBase.AddFieldPropertyMap("code", "Code", CData.SQLFormatEnum.cdString)
        MyBase.AddFieldPropertyMap("level", "Level", CData.SQLFormatEnum.cdNumeric)
        MyBase.AddFieldPropertyMap("parent_id", "ParentId", CData.SQLFormatEnum.cdNumeric)
        MyBase.AddFieldPropertyMap("isleaf", "IsLeafLevel", CData.SQLFormatEnum.cdNumeric)
        MyBase.AddFieldPropertyMap("layout_code", "LayoutCode", CData.SQLFormatEnum.cdNumeric)
        MyBase.AddFieldPropertyMap("financial_cat_code", "FinancialCategoryCode", CData.SQLFormatEnum.cdString)
        MyBase.AddFieldPropertyMap("financial_cat_desc", "FinancialCategoryDesc", CData.SQLFormatEnum.cdString)
        MyBase.AddFieldPropertyMap("company_id", "CompanyId", CData.SQLFormatEnum.cdNumeric)
    End Sub

    Protected Overrides Sub SetForeignObjectExposers()
    End Sub

    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
    End Function

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Returns a list because nothing here makes a code unique; matches only within this hierarchy.
    ''' </summary>
    Public Function GetByCode(ByVal Code As String) As Collections.ArrayList
        Dim arResult As Collections.ArrayList
        Dim searchCriteria(1, 1) As Object
        searchCriteria(0, 0) = "Code"
        searchCriteria(1, 0) = Code

        searchCriteria(0, 1) = "HierarchyId"
        searchCriteria(1, 1) = Me.HierarchyId
        arResult = GetSearchedListOf(searchCriteria)
        Return arResult
    End Function

    Public Property ParentByCode() As String
        Get
            Return Parent.Code
        End Get
        Set(ByVal Value As String)
            Dim oData As New CData(MyBase.ConnectionString)
            Dim mID As Object
            ' Takes the lowest id when several rows share the code. If none matches or the id is
            ' not positive, ParentId keeps its old value, and unlike the Parent setter Level is
            ' never changed.
            mID = oData.ExecuteScalar("SELECT MIN(id) FROM accounthierarchy WHERE hierarchy_id = " & Me.HierarchyId & " AND code = '" & Replace(Value, "'", "''") & "'")
            If Not IsDBNull(mID) Then
                mID = CLng(mID)
                If CLng(mID) > 0 Then Me.ParentId = CLng(mID)
            End If
            oData.DisConnect()
            oData = Nothing
        End Set
    End Property


    ''' <summary>
    ''' Counts parent hops until a row with ParentId 0, loading each ancestor from the database;
    ''' e.g. leaf to A to root gives 2, and a parentless row gives 0.
    ''' </summary>
    Public ReadOnly Property AssignedLevel() As Long
        Get
            Dim lvl As Long
            Dim p As ALHierarchy
            p = Me
            While p.ParentId <> 0
                lvl += 1
                p = p.Parent
            End While
            Return lvl
        End Get
    End Property


    ''' <summary>
    ''' Fixed required depth of 6; assignments are ignored. Both ancestor queries derive their alias
    ''' count (7) and column offsets from this value.
    ''' </summary>
    Public Property LeafAssignEnforceLevel() As Long
        Get
            Return 6
        End Get
        Set(ByVal Value As Long)
        End Set
    End Property

    ''' <summary>
    ''' Finds leaves of this hierarchy that are mapped to a parent but sit in an ancestor chain
    ''' shorter than LeafAssignEnforceLevel requires.
    ''' </summary>
    Public Function GetListOfBadAssignedLeaves() As ArrayList
        Dim dt As DataTable
        Dim objData As CData
        Dim SQL, SQLSelect, SQLJoin, SQLWHERE As String
        objData = New CData(ConnectionString)
        Dim arResults As New ArrayList
        Dim I As Long

        SQL = "SELECT h1.name, h1.id, "
        SQLJoin = ""
        SQLWHERE = "WHERE h1.isleaf = 1 "
        ' For 6 this builds aliases h1 to h7, selecting each code and wrapping each join in
        ' parentheses: (( accounthierarchy h1 ) LEFT JOIN accounthierarchy h2 ON h1.parent_id =
        ' h2.id ) and so on, so hN is the (N-1)th ancestor of leaf h1.
        For I = 1 To Me.LeafAssignEnforceLevel + 1
            SQLSelect = SQLSelect & "h" & I.ToString & ".code "
            SQLJoin = "(" & SQLJoin & " accounthierarchy " & "h" & I.ToString
            If I > 1 Then
                SQLJoin = SQLJoin & " ON " & "h" & (I - 1).ToString & ".parent_id = h" & I.ToString & ".id "
            End If
            SQLJoin = SQLJoin & " ) "
            If I <> Me.LeafAssignEnforceLevel + 1 Then
                SQLSelect = SQLSelect & ", " & vbNewLine
            End If
            If I <> Me.LeafAssignEnforceLevel + 1 Then
                SQLJoin = SQLJoin & " LEFT JOIN " & vbNewLine
            End If
        Next I
        SQLJoin = "FROM  " & SQLJoin
        ' A leaf is bad when h2 exists but the chain stops before h6, i.e. it has 1 to 4
        ' ancestors; a leaf below five ancestors passes. Only h1 is filtered by hierarchy id.
        SQLWHERE = SQLWHERE & " AND (h1.hierarchy_id = " & Me.HierarchyId & ") AND (h2.code IS NOT NULL) "
        SQLWHERE = SQLWHERE & " AND (h" & Me.LeafAssignEnforceLevel & ".code IS NULL )"
        SQL = SQL & vbNewLine & SQLSelect & vbNewLine & SQLJoin & vbNewLine & SQLWHERE
        dt = objData.GetDataTable(SQL)
        Dim o As ALHierarchy
        For I = 0 To dt.Rows.Count - 1
            'Name, ID, code
            o = New ALHierarchy(ConnectionString, HierarchyId)
            ' Columns are h1.name, h1.id, h1.code in that order; only these three properties are
            ' filled, so the objects are not full records.
            o.Name = dt.Rows(I)(0)
            o.ID = dt.Rows(I)(1) ' id
            o.Code = dt.Rows(I)(2) ' code
            arResults.Add(o)
        Next
        Return arResults
    End Function

    ''' <summary>
    ''' Reloads each bad leaf by id into one reused object before clearing its parent, so Save
    ''' writes a fully loaded row rather than the partial query objects; Parent = Nothing also sets
    ''' Level to 0.
    ''' </summary>
    Public Sub ResetBadMappedAccounts()
        Dim arAccounts As New ArrayList
        Dim oAccount As New ALHierarchy(Me.ConnectionString, Me.HierarchyId)
        Dim I As Long
        arAccounts = GetListOfBadAssignedLeaves()
        If Not arAccounts Is Nothing Then
            If arAccounts.Count > 0 Then
                For I = 0 To arAccounts.Count - 1
                    If (oAccount.GetByID(arAccounts(I).id)) Then
                        oAccount.Parent = Nothing
                        oAccount.Save()
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lists every mapped leaf of this hierarchy with the codes and names of up to six ancestors,
    ''' without the depth test used for bad leaves.
    ''' </summary>
    Public Function GetListOfLeavesWithCategories() As ArrayList
        Dim dt As DataTable
        Dim objData As CData
        Dim SQL, SQLSelect, SQLSelectName, SQLJoin, SQLWHERE As String
        objData = New CData(ConnectionString)
        Dim arResults As New ArrayList
        Dim I As Long
        Dim x As Integer

        ' Resets only this instance's array; the results below are stored on new objects.
        ReDim mstrAssignedLevel(0)

        SQL = "SELECT h1.name, h1.id, "
        SQLJoin = ""
        SQLWHERE = "WHERE h1.isleaf = 1 "
        ' Unlike the bad-leaf query, h1 stays bare and parentheses open from the second alias,
        ' giving ( accounthierarchy h1 LEFT JOIN accounthierarchy h2 ON h1.parent_id = h2.id ) and
        ' onward.
        For I = 1 To Me.LeafAssignEnforceLevel + 1
            SQLSelect = SQLSelect & "h" & I.ToString & ".code "
            SQLSelectName = SQLSelectName & "h" & I.ToString & ".name "
            If I > 1 Then
                SQLJoin = "( " & SQLJoin & " accounthierarchy " & "h" & I.ToString
                SQLJoin = SQLJoin & " ON " & "h" & (I - 1).ToString & ".parent_id = h" & I.ToString & ".id "
                SQLJoin = SQLJoin & " ) "
            Else
                SQLJoin = " accounthierarchy " & "h" & I.ToString
            End If
            If I <> Me.LeafAssignEnforceLevel + 1 Then
                SQLSelect = SQLSelect & ", " & vbNewLine
            End If
            If I <> Me.LeafAssignEnforceLevel + 1 Then
                SQLSelectName = SQLSelectName & ", " & vbNewLine
            End If
            If I <> Me.LeafAssignEnforceLevel + 1 Then
                SQLJoin = SQLJoin & " LEFT JOIN " & vbNewLine
            End If
        Next I
        SQLJoin = "FROM  " & SQLJoin
        SQLWHERE = SQLWHERE & " AND (h1.hierarchy_id = " & Me.HierarchyId & ") AND (h2.code IS NOT NULL) "
        ' Resulting columns: 0 h1.name, 1 h1.id, 2 to 8 the codes of h1 to h7, 9 to 15 the names
        ' of h1 to h7.
        SQL = SQL & vbNewLine & SQLSelect & "," & SQLSelectName & vbNewLine & SQLJoin & vbNewLine & SQLWHERE
        dt = objData.GetDataTable(SQL)
        Dim o As ALHierarchy
        For I = 0 To dt.Rows.Count - 1
            'Name, ID, code
            o = New ALHierarchy(ConnectionString, HierarchyId)
            o.Name = dt.Rows(I)(0)
            o.ID = dt.Rows(I)(1) ' id
            o.Code = dt.Rows(I)(2) ' code
            o.IsLeafLevel = True
            ' Slot x holds ancestor x+1: x = 0 reads column 3 (h2.code, the direct parent) and
            ' column 0+3+6+1 = 10 (h2.name); x = 5 reads h7. Missing ancestors give empty strings.
            For x = 0 To LeafAssignEnforceLevel - 1
                o.SetAssignedCategory(x) = IIf(IsDBNull(dt.Rows(I)(x + 3)), "", dt.Rows(I)(x + 3))
                o.SetAssignedCategoryDesc(x) = IIf(IsDBNull(dt.Rows(I)(CInt(x + 3 + LeafAssignEnforceLevel + 1))), "", dt.Rows(I)(CInt(x + 3 + LeafAssignEnforceLevel + 1)))
            Next x
            arResults.Add(o)
        Next
        Return arResults
    End Function

    Default Friend WriteOnly Property SetAssignedCategory(ByVal Index As Long) As String
        Set(ByVal Value As String)
            ' Grows the array with ReDim Preserve when Index is past the upper bound, e.g. setting
            ' index 5 on the initial one-slot array makes six slots; skipped slots stay Nothing.
            If Index > mstrAssignedLevel.GetUpperBound(0) Then
                ReDim Preserve mstrAssignedLevel(Index)
            End If
            mstrAssignedLevel(Index) = Value
        End Set
    End Property

    Public ReadOnly Property AssignedCategory(ByVal Index As Long) As String
        Get
            ' Does not grow the array: an index beyond what was set throws
            ' IndexOutOfRangeException, so only objects from GetListOfLeavesWithCategories carry
            ' slots 0 to 5.
            Return mstrAssignedLevel(Index)
        End Get
    End Property

    Friend WriteOnly Property SetAssignedCategoryDesc(ByVal Index As Long) As String
        Set(ByVal Value As String)
            ' Same growth rule as SetAssignedCategory, kept in a separate array so codes and names
            ' share indexes.
            If Index > mstrAssignedLevelDesc.GetUpperBound(0) Then
                ReDim Preserve mstrAssignedLevelDesc(Index)
            End If
            mstrAssignedLevelDesc(Index) = Value
        End Set
    End Property

    Public ReadOnly Property AssignedCategoryDesc(ByVal Index As Long) As String
        Get
            Return mstrAssignedLevelDesc(Index)
        End Get
    End Property


    Public Sub AssignChildrenToParent(ByVal ParentID As Long, ByVal ChildrenIDs As String)
        Dim SQL As String
        Dim objData As New CData(ConnectionString)
        Dim safeIDs As New List(Of String)
        Dim idValue As Long
        For Each idPart As String In Split(ChildrenIDs, ",")
            ' Each comma-separated part is trimmed of spaces and single quotes and kept only if it
            ' parses as Long, so "12, '15',abc" becomes 12,15. With no valid id the method returns
            ' before any update.
            If Long.TryParse(Trim(idPart).Trim("'"c), idValue) Then safeIDs.Add(idValue.ToString)
        Next
        If safeIDs.Count = 0 Then Exit Sub
        ' The update targets ids only and is not limited to this hierarchy.
        SQL = "UPDATE accounthierarchy SET parent_id = " & ParentID & " WHERE id IN (" & String.Join(",", safeIDs) & ")"
        objData.ExecTransaction(SQL)
        objData.DisConnect()
    End Sub

    Public Sub UnAssignAllLeaves()
        Dim SQL As String
        Dim objData As New CData(ConnectionString)
        ' Detaches every leaf of this hierarchy in one statement; their level values are left as
        ' they are.
        SQL = "UPDATE accounthierarchy SET parent_id = 0 WHERE isleaf = 1 AND hierarchy_id = " & mlngHierarchyId
        objData.ExecTransaction(SQL)
        objData.DisConnect()
    End Sub

    Public ReadOnly Property CountMappedLeaves As Long
        Get
            Dim oData As New CData(ConnectionString)
            ' Uses mstrTableName, so the BaseTable constructor changes what is counted, and counts
            ' mapped leaves in all hierarchies of that table since there is no hierarchy filter;
            ' NULL and 0 parent ids both count as unmapped.
            Dim mappedCount As Object = oData.ExecuteScalar("SELECT COUNT(*) FROM " & Me.mstrTableName & " WHERE isleaf = 1 AND ((parent_id IS NOT NULL) AND (parent_id <> 0))")
            Return MapNull(mappedCount, 0)
        End Get
    End Property

#End Region

End Class

''' <summary>
''' Same entity narrowed to leaves: listing and counting go through the leaf search instead of all
''' rows.
''' </summary>
Public Class ALAccountCodes
    Inherits ALHierarchy

    Public Sub New(ByVal ConnectionString As String, ByVal HierarchyID As Long)
        MyBase.new(ConnectionString, HierarchyID)
    End Sub

    Public Sub New(ByVal ConnectionString As String, ByVal HierarchyName As String)
        MyBase.new(ConnectionString, HierarchyName)
    End Sub
    Public Sub New(ByVal ConnectionString As String, ByVal HierarchyID As Long, ByVal BaseTable As String)
        MyBase.new(ConnectionString, HierarchyID, BaseTable)
    End Sub
    Public Overrides Function GetListOf() As System.Collections.ArrayList
        ' Returns leaves from every hierarchy, since the parameterless GetListOfLeaves adds no
        ' hierarchy criterion.
        Return MyBase.GetListOfLeaves()
    End Function

    Public Overrides ReadOnly Property Count() As Long
        Get
            ' Runs the full leaf query on each read and counts the returned list.
            Count = GetListOfLeaves.Count
        End Get
    End Property

End Class

''' <summary>
''' Comparer for sorting lists of ALHierarchy items; any other item type fails the CType cast.
''' </summary>
Public Class ALHierarchySorter
    Implements IComparer

    Public Enum eSortProperties
        ID
        Code
        Name
    End Enum

    Private meSelectedSortProp As eSortProperties

    Public Property SortProperty() As eSortProperties
        Get
            Return meSelectedSortProp
        End Get
        Set(ByVal Value As eSortProperties)
            meSelectedSortProp = Value
        End Set
    End Property

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim ret As Integer
        Select Case meSelectedSortProp
            Case eSortProperties.ID
                ret = CType(x, ALHierarchy).ID.CompareTo(CType(y, ALHierarchy).ID)
            Case eSortProperties.Code
                ' String.Compare is culture- and case-sensitive and orders a Nothing code before
                ' any string.
                ret = String.Compare(CType(x, ALHierarchy).Code, CType(y, ALHierarchy).Code)
            Case eSortProperties.Name
                ret = String.Compare(CType(x, ALHierarchy).Name, CType(y, ALHierarchy).Name)
        End Select
        Return ret
    End Function

    ''' <summary>
    ''' The sort key chosen here can still be changed later through SortProperty.
    ''' </summary>
    Public Sub New(ByVal CompareMethod As eSortProperties)
        MyBase.New()
        meSelectedSortProp = CompareMethod
    End Sub

End Class
