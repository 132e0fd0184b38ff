''' <summary>
''' Exposes a fixed catalogue of comparison operators as a browsable row cursor over a DataView.
''' Refresh builds the table from four parallel arrays (symbol text, display name, whether a
''' comparison value is needed, enum ID), matched by index. Refresh must run before any row member,
''' since dvData stays Nothing until then. Callers position the cursor with MoveFirst, MoveNext and
''' SSeek, test EOF or NoData, and read ID, Name, Needs_Comparator or raw_data from the row at
''' miCurrRow.
''' </summary>
Friend Class COperator
    Implements IBrowsable

    Private dvData As DataView
    ''' <summary>
    ''' Zero-based index into dvData; it may sit at -1 or at Count, where row reads fail.
    ''' </summary>
    Private miCurrRow As Integer
    Private moParent As IBrowsable

    Enum eOperators As Integer
        eEqualTo = 1
        eGreaterThan
        eLessThan
        eLessThanOrEqualTo
        eGreaterThanOrEqualTo
        eIsLike
        eNotEqualTo
        eBeginsWith
        eEndsWith
        eContains
        eDoesNotBeginWith
        eDoesNotEndWith
        eDoesNotContain
        eIsNull
        eIsNotNull
        eIsNotLike
        eIn
        eNotIn
        eInSubQuery
        eNotInSubQuery
        eInParallelQuery
        eNotInParallelQuery
    End Enum
    Public Sub New()
        MyBase.New()
    End Sub

    Private ReadOnly Property Children() As IBrowsable Implements IBrowsable.Children
        Get
            ' Operators have no child level to browse into.
            Children = Nothing
        End Get
    End Property

    ''' <summary>
    ''' The cursor is past the end when it equals the row count.
    ''' </summary>
    Private ReadOnly Property EOF() As Boolean Implements IBrowsable.EOF
        Get
            ' EOF is only detected at exactly Count; MoveNext has no bound check, so stepping past
            ' Count never reports EOF again.
            If miCurrRow = dvData.Count Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Private ReadOnly Property ID() As Integer Implements IBrowsable.ID
        Get
            Return dvData.Item(miCurrRow)("ID")
        End Get
    End Property

    Private Sub MoveFirst() Implements IBrowsable.MoveFirst
        miCurrRow = 0
    End Sub

    Private Sub MoveLast() Implements IBrowsable.MoveLast
        ' On an empty view this leaves the cursor at -1.
        miCurrRow = dvData.Count - 1
    End Sub

    Private Sub MoveNext() Implements IBrowsable.MoveNext
        miCurrRow = miCurrRow + 1
    End Sub

    Private Sub MovePrevious() Implements IBrowsable.MovePrevious
        miCurrRow = miCurrRow - 1
    End Sub

    Private ReadOnly Property Name() As String Implements IBrowsable.Name
        Get
            ' DataRow column lookup ignores case, so "Name" finds the column created as "name".
            Return dvData.Item(miCurrRow)("Name")
        End Get
    End Property

    Private Property Parent() As IBrowsable Implements IBrowsable.Parent
        Get
            Parent = moParent
        End Get
        Set(ByVal Value As IBrowsable)
            moParent = Value
        End Set
    End Property

    Private Sub Refresh() Implements IBrowsable.Refresh

        Dim liCount As Long

        ' The previous view is disposed before rebuilding, so repeated Refresh calls always start
        ' from a fresh table.
        If Me.dvData IsNot Nothing Then
            Call Me.dvData.Dispose()
            Me.dvData = Nothing
        End If

        Dim lvOperators As Object = SupportedOperators
        Dim lvOpAliases As Object = SupportedOperatorAliases
        Dim lvNeedsComparator As Object = SupportedOperatorRequiresComparator
        Dim lvOpIDs As Object = SupportedOperatorIDs

        Dim dt As New DataTable

        Dim col As New DataColumn
        col.ColumnName = "ID"
        ' Int16 is enough for the ID column because the enum runs from 1 to 22.
        col.DataType = System.Type.GetType("System.Int16")
        dt.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "name"
        col.DataType = System.Type.GetType("System.String")
        dt.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "tech_op"
        col.DataType = System.Type.GetType("System.String")
        dt.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "needs_comparator"
        col.DataType = System.Type.GetType("System.Boolean")
        dt.Columns.Add(col)

        Dim dr As DataRow

        ' The four arrays must keep the same length and order; index 13 yields tech_op "Is Null",
        ' name "Is Null", needs_comparator False and ID eIsNull (14).
        For liCount = LBound(lvOperators) To UBound(lvOperators)
            dr = dt.NewRow
            ' Lowercase "id" still resolves to the "ID" column because the lookup ignores case.
            dr("id") = lvOpIDs(liCount)
            dr("name") = lvOpAliases(liCount)
            dr("tech_op") = lvOperators(liCount)
            dr("needs_comparator") = lvNeedsComparator(liCount)
            dt.Rows.Add(dr)
        Next

        dvData = dt.DefaultView

    End Sub

    Private Function SSeek(ByVal ID As Long) As Boolean Implements IBrowsable.SSeek

        ' The filter is cleared so the scan covers every row, not just a previously filtered
        ' subset.
        dvData.RowFilter = ""

        miCurrRow = -1
        SSeek = False

        ' Linear scan from the first row; on a match the cursor stays on that row, while on no
        ' match it ends on the last row, or -1 if the view is empty, and False is returned.
        Do While SSeek = False And miCurrRow < dvData.Count - 1
            miCurrRow = miCurrRow + 1
            If dvData.Item(miCurrRow)("ID") = ID Then
                SSeek = True
            End If
        Loop

    End Function
    Public ReadOnly Property SupportedOperators As Object
        Get
            ' Entries 17/19 and 18/20 share the same "In"/"Not In" text; the ID and display name
            ' keep them apart.
            Return New Object() {
                                    "=",
                                    ">",
                                    "<",
                                    "<=",
                                    ">=",
                                    "Like",
                                    "<>",
                                    "Like <<PARAM%>>",
                                    "Like <<%PARAM>>",
                                    "Like <<%PARAM%>>",
                                    "Not Like <<PARAM%>>",
                                    "Not Like <<%PARAM>>",
                                    "Not Like <<%PARAM%>>",
                                    "Is Null",
                                    "Is Not Null",
                                    "Not Like",
                                    "In",
                                    "Not In",
                                    "In",
                                    "Not In",
                                    "In Parallel Query <<PQ>>",
                                    "Not In Parallel Query <<PQ>>"
                                    }
        End Get
    End Property
    Public ReadOnly Property SupportedOperatorAliases As Object
        Get
            Return New Object() _
               {"Equal To",
                "Greater Than",
                "Less Than",
                "Less Than Or Equal To",
                "Greater Than Or Equal To",
                "Is Like",
                "Not Equal To",
                "Begins With",
                "Ends With",
                "Contains",
                "Does Not Begin With",
                "Does Not End With",
                "Does Not Contain",
                "Is Null",
                "Is Not Null",
                "Is Not Like",
                "Is In",
                "Is Not In",
                "Is In Sub-Query",
                "Is Not In Sub-Query",
                "Is In Parallel Query",
                "Is Not In Parallel Query"}
        End Get
    End Property
    Public ReadOnly Property SupportedOperatorRequiresComparator As Object
        Get
            ' Only Is Null and Is Not Null, at positions 14 and 15, take no comparison value.
            Return New Object() _
                {True,
                True,
                True,
                True,
                True,
                True,
                True,
                True,
                True,
                True,
                True,
                True,
                True,
                False,
                False,
                True,
                True,
                True,
                True,
                True,
                True,
                True}
        End Get
    End Property
    Public ReadOnly Property SupportedOperatorIDs As Object
        Get
            ' Enum values are listed in declaration order, so each ID equals its array position
            ' plus one.
            Return New Object() _
                {
                    eOperators.eEqualTo,
                    eOperators.eGreaterThan,
                    eOperators.eLessThan,
                    eOperators.eLessThanOrEqualTo,
                    eOperators.eGreaterThanOrEqualTo,
                    eOperators.eIsLike,
                    eOperators.eNotEqualTo,
                    eOperators.eBeginsWith,
                    eOperators.eEndsWith,
                    eOperators.eContains,
                    eOperators.eDoesNotBeginWith,
                    eOperators.eDoesNotEndWith,
                    eOperators.eDoesNotContain,
                    eOperators.eIsNull,
                    eOperators.eIsNotNull,
                    eOperators.eIsNotLike,
                    eOperators.eIn,
                    eOperators.eNotIn,
                    eOperators.eInSubQuery,
                    eOperators.eNotInSubQuery,
                    eOperators.eInParallelQuery,
                    eOperators.eNotInParallelQuery
                }
        End Get
    End Property

    Public ReadOnly Property Needs_Comparator As Boolean
        Get
            ' Reads the current row, so the cursor must lie within 0 to Count-1.
            Return dvData.Item(miCurrRow)("needs_comparator")
        End Get
    End Property

    Private Function CastMe() As Object Implements IBrowsable.CastMe

        Return Nothing

    End Function

    Private ReadOnly Property raw_data As DataRowView Implements IBrowsable.raw_data
        Get
            Return dvData.Item(miCurrRow)
        End Get
    End Property

    Public Function CastBrowsable() As IBrowsable

        ' The interface members here are Private, so callers reach them through the IBrowsable
        ' reference that ICast.CastXBrowsable returns for this instance.
        Dim lo As New ICast

        CastBrowsable = lo.CastXBrowsable(Me)

    End Function

    Public ReadOnly Property NoData() As Boolean Implements IBrowsable.NoData
        Get
            ' True whenever the view has no rows; after Refresh the table always holds the 22
            ' catalogue rows.
            Return IIf(dvData.Count = 0, True, False)
        End Get
    End Property

End Class
