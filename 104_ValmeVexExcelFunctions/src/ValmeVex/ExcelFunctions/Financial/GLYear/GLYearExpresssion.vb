' Public entry point for a GL year expression. The constructor runs the Parser, which fills the
' year parts list through a ByRef argument. It then expands the parts into every year, sorts them,
' reduces them to distinct values and builds string and object arrays. All of this is computed
' once in the constructor. Every public accessor except IsValid and ParseErrorPosition throws when
' the parse result is not Valid.
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Financial.GLYear

Namespace ValmeVex.ExcelFunctions.Financial.GLYear
    Public Class GLYearExpresssion

        Friend Sub New(ByVal GLYearExpressionText As String)

            mstrYearExpressionText = GLYearExpressionText

            ' Scan and Parse GLYear parts
            Dim objTokenizer As New Scanner
            objTokenizer.Scan(GLYearExpressionText)

            mobjParser = New Parser()

            ' The Parser writes the parts into the field through the ByRef argument. The expansion
            ' below runs whatever the result, but the accessors check validity before they return
            ' anything.
            mParseResult = mobjParser.Parse(GLYearExpressionText, mlstGLYearExpressionParts)

            ' process Years from parts
            mlstAllYears = GetYearsFromParts()
            ' Sorting comes before Distinct. For "2024, 2023, 2024" the full list is 2023, 2024,
            ' 2024 and the distinct list is 2023, 2024.
            mlstAllYears.Sort()

            mlstDistinctYears = mlstAllYears.Distinct.ToList()

            'set string and object arrays
            Dim lstTempYearsContainer As New List(Of String)

            For Each objYear As Integer In mlstDistinctYears
                lstTempYearsContainer.Add(objYear.ToString)
            Next

            mDistinctYearsStringArray = lstTempYearsContainer.ToArray
            mDistinctYearsObjectArray = lstTempYearsContainer.Select(Function(x) CObj(x)).ToArray

        End Sub
        Public ReadOnly Property GLYearParts() As List(Of GLYearBase)
            Get
                AssertExpressionValid()
                Return mlstGLYearExpressionParts
            End Get
        End Property

        ''' <summary>
        ''' A GLYearSingle is parsed from its digit string, and a GLYearRange adds every year from
        ''' its start to its end, inclusive. Any other part type throws.
        ''' </summary>
        Private Function GetYearsFromParts() As List(Of Integer)

            Dim lstTempYearContainer As New List(Of Integer)

            ' build a list of Years from the parts list
            For Each part As GLYearBase In mlstGLYearExpressionParts
                If TypeOf (part) Is GLYearSingle Then
                    lstTempYearContainer.Add(Integer.Parse(DirectCast(part, GLYearSingle).Year))
                ElseIf TypeOf (part) Is GLYearRange Then
                    With DirectCast(part, GLYearRange)
                        ' A range whose start is greater than its end adds no years, because the
                        ' default step is 1.
                        For i As Integer = .FromYear To .ToYear
                            lstTempYearContainer.Add(i)
                        Next
                    End With
                Else
                    Throw New Exception("Unhandled type in GetYearsInParts")
                End If
            Next

            Return lstTempYearContainer

        End Function
        Public ReadOnly Property AllYears() As List(Of Integer)
            Get
                AssertExpressionValid()
                Return mlstAllYears
            End Get
        End Property
        Public ReadOnly Property DistinctYears() As List(Of Integer)
            Get
                AssertExpressionValid()
                Return mlstDistinctYears
            End Get
        End Property
        Public ReadOnly Property DistinctYearsStringArray() As String()
            Get
                AssertExpressionValid()
                Return mDistinctYearsStringArray
            End Get
        End Property
        Public ReadOnly Property DistinctYearsObjectArray() As Object()
            Get
                AssertExpressionValid()
                Return mDistinctYearsObjectArray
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
        ''' The exception text comes from the resource table and uses the original text, the
        ''' lower-cased parse result name and the Parser's error index.
        ''' </summary>
        Private Sub AssertExpressionValid()
            If Not IsValid Then
                Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_PARSE_GLYEAR_INVALID",
                                                                            mstrYearExpressionText,
                                                                            ParseResult.ToString.ToLower(),
                                                                            ParseErrorPosition))
            End If
        End Sub

        Private mstrYearExpressionText As String
        Private mlstGLYearExpressionParts As New List(Of GLYearBase)
        Private mobjParser As New Parser
        Private mParseResult As Parser.ParseResult

        Private mlstDistinctYears As New List(Of Integer)
        Private mlstAllYears As New List(Of Integer)
        Private mDistinctYearsStringArray() As String
        Private mDistinctYearsObjectArray() As Object

    End Class

End Namespace
