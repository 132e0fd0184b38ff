' Presents the comparison operators as a browsable source that has no database table behind it.
' Refresh builds an in-memory ADO recordset from four parallel arrays of 22 entries. Position i in
' each array describes the same operator, and that operator's row gets id i+1. rstData stays
' Nothing until Refresh runs, so callers must call it before navigating, reading ID, Name or
' TypeKEY, or seeking. SSeek finds a row by id, and SeekOp finds one by its displayed label.
Imports ADODB

Friend Class CXLentOperator
    Implements PLLIB.IBrowsable

    ''' <summary>
    ''' Holds the generated operator rows; Refresh is the only place it is created, and each call
    ''' replaces it.
    ''' </summary>
    Private rstData As ADODB.Recordset

    'parents & children
    Private moParent As PLLIB.IBrowsable

    ''' <summary>
    ''' Closes the recordset if it is still open and drops the reference; On Error Resume Next stops
    ''' any error during this cleanup from propagating.
    ''' </summary>
    Private Sub Class_Terminate()
        On Error Resume Next

        If rstData IsNot Nothing Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If
        rstData = Nothing

    End Sub

#Region "Enums"

    ''' <summary>
    ''' Values start at 1 and rise by one, so eEqualTo = 1 through eNotBetweenSubQuery = 24; the
    ''' Supported* arrays stop at eNotInParallelQuery = 22, so the last two values get no row.
    ''' </summary>
    Enum eOperators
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
        eBetweenSubQuery
        eNotBetweenSubQuery

    End Enum

#End Region

#Region ""

    ''' <summary>
    ''' Operators have no children, so browsing stops at this level.
    ''' </summary>
    ReadOnly Property child() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Children
        Get
            child = Nothing
        End Get

    End Property

    ReadOnly Property Item(ByVal Name As String) As Object Implements PLLIB.IBrowsable.Item
        Get

        End Get
    End Property

    ReadOnly Property ID() As Integer Implements PLLIB.IBrowsable.ID
        Get
            ID = rstData.Fields("ID").Value
        End Get
    End Property

    ReadOnly Property Name() As String Implements PLLIB.IBrowsable.Name
        Get
            Name = rstData.Fields("Name").Value
        End Get
    End Property

    Property Parent() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Parent
        Get
            Parent = moParent
        End Get
        Set(ByVal Value As PLLIB.IBrowsable)
            moParent = Value
        End Set
    End Property

    ''' <summary>
    ''' Level is not stored: the empty getter yields the Integer default 0 and the setter discards
    ''' the value.
    ''' </summary>
    Property Level() As Integer Implements PLLIB.IBrowsable.Level
        Get

        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property

    ReadOnly Property RawData() As ADOR.Recordset Implements PLLIB.IBrowsable.RawData
        Get
            RawData = rstData
        End Get
    End Property

    ''' <summary>
    ''' Holds the technical operator text that Refresh writes to tech_op, aligned by position with
    ''' the label, comparator-flag and id arrays. For example, index 7 holds "Like
    ''' &lt;&lt;PARAM%&gt;&gt;", which pairs with the begins-with label and id 8. "In" and "Not In"
    ''' each appear twice, so the id separates the plain and sub-query forms. Adding or removing an
    ''' entry means changing all four arrays at the same index.
    ''' </summary>
    ReadOnly Property SupportedOperators()
        Get

            'devnote: appears BAD design, but is necessary due to
            'different app specific operators...

            SupportedOperators = New Object() _
                            {"=", ">", "<", "<=", ">=", "Like", "<>", _
                             "Like <<PARAM%>>", "Like <<%PARAM>>", "Like <<%PARAM%>>", _
                         "Not Like <<PARAM%>>", "Not Like <<%PARAM>>", "Not Like <<%PARAM%>>", "Is Null", "Is Not Null", "Not Like", "In", "Not In", "In", "Not In", "In Parallel Query <<PQ>>", "Not In Parallel Query <<PQ>>"}

        End Get
    End Property

    ''' <summary>
    ''' Holds localized labels, fetched again through GetLabel on each read; Refresh stores them in
    ''' the name column, which SeekOp matches against.
    ''' </summary>
    ReadOnly Property SupportedOperatorAliases()
        Get

            'returns a list of metalabels
            With GLOB.AXLentAdmin
                SupportedOperatorAliases = New Object() _
                    {.GetLabel("OBJ_OP_EQ_TO", Nothing), _
                     .GetLabel("OBJ_OP_GREATER_THAN", Nothing), _
                     .GetLabel("OBJ_OP_LESS_THAN", Nothing), _
                     .GetLabel("OBJ_OP_LESS_THAN_OR_EQUAL", Nothing), _
                     .GetLabel("OBJ_OP_GREATER_THAN_OR_EQUAL", Nothing), _
                     .GetLabel("OBJ_OP_IS_LIKE", Nothing), _
                     .GetLabel("OBJ_OP_NOT_EQUAL_TO", Nothing), _
                     .GetLabel("OBJ_OP_BEGINS_WITH", Nothing), _
                     .GetLabel("OBJ_OP_ENDS_WITH", Nothing), _
                     .GetLabel("OBJ_OP_CONTAINS", Nothing), _
                     .GetLabel("OBJ_OP_NOT_BEGINS_WITH", Nothing), _
                     .GetLabel("OBJ_OP_NOT_ENDS_WITH", Nothing), _
                     .GetLabel("OBJ_OP_NOT_CONTAINS", Nothing), _
                     .GetLabel("OBJ_OP_IS_NULL", Nothing), _
                     .GetLabel("OBJ_OP_IS_NOT_NULL", Nothing), _
                     .GetLabel("OBJ_OP_IS_NOT_LIKE", Nothing), _
                     .GetLabel("OBJ_OP_IS_IN", Nothing), _
                     .GetLabel("OBJ_OP_IS_NOT_IN", Nothing), _
                     .GetLabel("OBJ_OP_IS_IN_SUB_QUERY", Nothing), _
                     .GetLabel("OBJ_OP_IS_NOT_IN_SUB_QUERY", Nothing), _
                     .GetLabel("OBJ_OP_IS_IN_PARALLEL_QUERY", Nothing), _
                     .GetLabel("OBJ_OP_IS_NOT_IN_PARALLEL_QUERY", Nothing)}
            End With


        End Get
    End Property


    ''' <summary>
    ''' Only indexes 13 and 14 (Is Null, Is Not Null) are False; Refresh copies each flag into
    ''' needs_comparator for the matching row.
    ''' </summary>
    ReadOnly Property SupportedOperatorRequiresComparator()
        Get

            'NOTE: currently all Operators can set their comparator with the exception
            'of IS NULL and IS NOT NULL, so this array returns true for everything but those
            'users should not be able to set the comparator for a 'IS NULL' operator

            SupportedOperatorRequiresComparator = New Object() _
                {True, True, True, True, True, True, True, _
                 True, True, True, True, True, True, _
                 False, False, True, True, True, True, True, True, True}


        End Get
    End Property

    ''' <summary>
    ''' The enum counts up from 1 in the same order, so each entry equals its index plus one, e.g.
    ''' index 13 holds eIsNull = 14.
    ''' </summary>
    ReadOnly Property SupportedOperatorIDs()
        Get

            SupportedOperatorIDs = New Object() _
                {eOperators.eEqualTo, _
                    eOperators.eGreaterThan, _
                    eOperators.eLessThan, _
                    eOperators.eLessThanOrEqualTo, _
                    eOperators.eGreaterThanOrEqualTo, _
                    eOperators.eIsLike, _
                    eOperators.eNotEqualTo, _
                    eOperators.eBeginsWith, _
                    eOperators.eEndsWith, _
                    eOperators.eContains, _
                    eOperators.eDoesNotBeginWith, _
                    eOperators.eDoesNotEndWith, _
                    eOperators.eDoesNotContain, _
                    eOperators.eIsNull, _
                    eOperators.eIsNotNull, _
                    eOperators.eIsNotLike, _
                    eOperators.eIn, _
                    eOperators.eNotIn, _
                    eOperators.eInSubQuery, _
                    eOperators.eNotInSubQuery, _
                    eOperators.eInParallelQuery, _
                    eOperators.eNotInParallelQuery}


        End Get
    End Property


    ReadOnly Property TypeKEY() As String Implements PLLIB.IBrowsable.TypeKEY
        Get
            ' Appends the current row's id, so each operator gets its own key, e.g. "Operator14"
            ' for Is Null; this requires the recordset to sit on a row.
            TypeKEY = "Operator" & Me.ID
        End Get

    End Property

    ReadOnly Property TypeName() As String Implements PLLIB.IBrowsable.TypeName
        Get
            TypeName = GLOB.AXLentAdmin.GetLabel("OBJ_COMP_OPERATOR", Nothing)
        End Get

    End Property


    Sub MoveLast() Implements PLLIB.IBrowsable.MoveLast
        rstData.MoveLast()
    End Sub
    Sub MoveFirst() Implements PLLIB.IBrowsable.MoveFirst
        rstData.MoveFirst()
    End Sub
    ReadOnly Property EOF() As Boolean Implements PLLIB.IBrowsable.EOF
        Get
            EOF = rstData.EOF
        End Get
    End Property
    ReadOnly Property BOF() As Boolean Implements PLLIB.IBrowsable.BOF

        Get
            BOF = rstData.BOF
        End Get
    End Property

    ''' <summary>
    ''' True only when the recordset is at both BOF and EOF, meaning it has no rows; after Refresh
    ''' it holds 22.
    ''' </summary>
    ReadOnly Property NoData() As Boolean Implements PLLIB.IBrowsable.NoData
        Get
            NoData = rstData.EOF And _
                     rstData.BOF
        End Get
    End Property

    Sub MovePrevious() Implements PLLIB.IBrowsable.MovePrevious
    End Sub

    Sub MoveNext() Implements PLLIB.IBrowsable.MoveNext

        rstData.MoveNext()


    End Sub

    ''' <summary>
    ''' Rebuilds the whole recordset from the arrays, closing any earlier one first.
    ''' </summary>
    Sub Refresh() Implements PLLIB.IBrowsable.Refresh

        If rstData IsNot Nothing Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If

        'there is no SQL Query for this class...
        'just read from the Supported* arrays and insert into the
        'recordset

        Dim Aliases As Object = SupportedOperators
        ' Aliases holds the technical operator text and Ops holds the labels; below, Ops goes into
        ' name and Aliases into tech_op.
        Dim Ops As Object = SupportedOperatorAliases
        Dim Requirement As Object = SupportedOperatorRequiresComparator
        Dim OpIDs As Object = SupportedOperatorIDs

        ' A new Recordset with no connection is an in-memory recordset; its fields must be
        ' appended before Open.
        rstData = New ADODB.Recordset
        With rstData
            .Fields.Append("id", ADODB.DataTypeEnum.adInteger)
            .Fields.Append("name", ADODB.DataTypeEnum.adVarChar, 100)
            .Fields.Append("tech_op", ADODB.DataTypeEnum.adVarChar, 100)
            .Fields.Append("needs_comparator", ADODB.DataTypeEnum.adInteger)

            'open the recordset
            .Open()

            'iterate through and add records to the recordset
            Dim lngIndex As Integer
            ' Walks indexes 0 to 21, reading all four arrays at the same index, so the arrays must
            ' be the same length. At index 13, for example, it adds id 14, the OBJ_OP_IS_NULL
            ' label, "Is Null" and False.
            For lngIndex = LBound(Aliases) To UBound(Aliases)
                .AddNew(New String() {"id", "name", "tech_op", "needs_comparator"}, _
                        New Object() {OpIDs(lngIndex), Ops(lngIndex), Aliases(lngIndex), Requirement(lngIndex)})
            Next

            ' UpdateBatch commits the added rows, and MoveFirst then leaves the cursor on id 1,
            ' the "=" operator.
            .UpdateBatch()
            .MoveFirst()
        End With

    End Sub

    Function SSeek(ByVal ID As Integer) As Boolean Implements PLLIB.IBrowsable.SSeek
        'seek the ID - if the seek fails
        '(ie can't find it) then put the recordset to EOF
        rstData.Filter = ADODB.FilterGroupEnum.adFilterNone
        rstData.MoveFirst()
        ' Find searches forward from the first row and leaves the cursor at EOF when no id
        ' matches, which makes SSeek return False.
        rstData.Find(" ID = " & ID.ToString)

        SSeek = rstData.EOF = False

    End Function

    Function SeekOp(ByVal OperatorAlias As String) As Boolean
        'seek the name - if the seek fails
        '(ie can't find it) then put the recordset to EOF
        rstData.MoveFirst()
        ' Doubles single quotes so the label stays a valid quoted literal inside the Find
        ' criterion, e.g. isn't becomes 'isn''t'.
        rstData.Find(" name = '" & Replace(OperatorAlias, "'", "''") & "'")

        SeekOp = rstData.EOF = False
    End Function


#End Region

End Class
