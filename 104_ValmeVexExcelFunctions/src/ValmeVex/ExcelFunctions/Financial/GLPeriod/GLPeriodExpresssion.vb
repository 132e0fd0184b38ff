' Public entry point for a GL period expression. The constructor runs the Parser over the text.
' When the text parses, the Parser fills the parts list with GLPeriodSingle and GLPeriodRange
' objects. Those parts are expanded into every period number, which is sorted, reduced to distinct
' values and copied into string and object arrays. All of this is computed once in the
' constructor. Each public accessor except IsValid and ParseErrorPosition throws when the parse
' result is not Valid.
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Financial.GLPeriod

Namespace ValmeVex.ExcelFunctions.Financial.GLPeriod

    Public Class GLPeriodExpresssion

        Friend Sub New(ByVal GLPeriodExpressionText As String)

            mstrPeriodExpressionText = GLPeriodExpressionText

            ' Scan and Parse GLperiod parts
            Dim objTokenizer As New Scanner
            objTokenizer.Scan(GLPeriodExpressionText)

            mobjParser = New Parser()

            ' The parts list is passed ByRef and is replaced only when the Parser reaches
            ' BuildGLPeriodList, which happens only for a Valid result. An invalid expression
            ' therefore keeps the empty list from the field initializer and expands to no periods.
            ' An empty or Nothing text parses as Valid with no parts.
            mParseResult = mobjParser.Parse(GLPeriodExpressionText, mlstGLPeriodExpressionParts)

            ' process periods from parts
            mlstAllPeriods = GetPeriodsFromParts()
            ' Sorting comes before Distinct. For "3, 1:3" the full list is 1, 2, 3, 3 and the
            ' distinct list is 1, 2, 3.
            mlstAllPeriods.Sort()

            mlstDistinctPeriods = mlstAllPeriods.Distinct.ToList()

            'set string and object arrays
            Dim lstTempPeriodsContainer As New List(Of String)

            For Each objPeriod As Integer In mlstDistinctPeriods
                lstTempPeriodsContainer.Add(objPeriod.ToString)
            Next

            mDistinctPeriodsStringArray = lstTempPeriodsContainer.ToArray
            ' The object array boxes the period strings, not the integers, so both arrays hold
            ' text such as "101".
            mDistinctPeriodsObjectArray = lstTempPeriodsContainer.Select(Function(x) CObj(x)).ToArray

        End Sub
        Friend ReadOnly Property GLPeriodParts() As List(Of GLPeriodBase)
            Get
                AssertExpressionValid()
                Return mlstGLPeriodExpressionParts
            End Get
        End Property

        ''' <summary>
        ''' Turns the parts into period numbers. A single period is parsed from its digit string,
        ''' and a range adds every integer from its start to its end, inclusive.
        ''' </summary>
        Private Function GetPeriodsFromParts() As List(Of Integer)

            Dim lstTempPeriodContainer As New List(Of Integer)

            ' build a list of periods from the parts list
            For Each part As GLPeriodBase In mlstGLPeriodExpressionParts
                If TypeOf (part) Is GLPeriodSingle Then
                    lstTempPeriodContainer.Add(Integer.Parse(DirectCast(part, GLPeriodSingle).Period))
                ElseIf TypeOf (part) Is GLPeriodRange Then
                    With DirectCast(part, GLPeriodRange)
                        ' A range written high to low, such as "105:101", adds nothing, because a
                        ' For loop with the default step of 1 does not run when the start is
                        ' greater than the end.
                        For i As Integer = .FromPeriod To .ToPeriod
                            lstTempPeriodContainer.Add(i)
                        Next
                    End With
                Else
                    Throw New Exception("Unhandled type in GetPeriodsInParts")
                End If
            Next

            Return lstTempPeriodContainer

        End Function
        Public ReadOnly Property AllPeriods() As List(Of Integer)
            Get
                AssertExpressionValid()
                Return mlstAllPeriods
            End Get
        End Property
        Public ReadOnly Property DistinctPeriods() As List(Of Integer)
            Get
                AssertExpressionValid()
                Return mlstDistinctPeriods
            End Get
        End Property
        Public ReadOnly Property DistinctPeriodsStringArray() As String()
            Get
                AssertExpressionValid()
                Return mDistinctPeriodsStringArray
            End Get
        End Property
        Public ReadOnly Property DistinctPeriodsObjectArray() As Object()
            Get
                AssertExpressionValid()
                Return mDistinctPeriodsObjectArray
            End Get
        End Property
        Public ReadOnly Property IsValid() As Boolean
            Get
                Return mParseResult = Parser.ParseResult.Valid
            End Get
        End Property
        Friend ReadOnly Property ParseResult() As Parser.ParseResult
            Get
                Return mParseResult
            End Get
        End Property
        Public ReadOnly Property ParseErrorPosition() As Integer
            Get
                Return mobjParser.ParseErrorPosition
            End Get
        End Property
        ''' <summary>
        ''' The exception text comes from the resource table. It is built from the original
        ''' expression, the lower-cased name of the parse result, such as "invalidrange", and the
        ''' Parser's error index.
        ''' </summary>
        Private Sub AssertExpressionValid()
            If Not IsValid Then
                Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_PARSE_GLPERIOD_INVALID",
                                                                            mstrPeriodExpressionText,
                                                                            ParseResult.ToString.ToLower(),
                                                                            ParseErrorPosition))
            End If
        End Sub

        Private mstrPeriodExpressionText As String
        Private mlstGLPeriodExpressionParts As New List(Of GLPeriodBase)
        Private mobjParser As New Parser
        Private mParseResult As Parser.ParseResult

        Private mlstDistinctPeriods As New List(Of Integer)
        Private mlstAllPeriods As New List(Of Integer)
        Private mDistinctPeriodsStringArray() As String
        Private mDistinctPeriodsObjectArray() As Object

    End Class

End Namespace
