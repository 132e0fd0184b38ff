''' <summary>
''' Holds a calculated report column whose expression is checked before it is stored, plus flags and
''' a number format that are saved as XML attributes. Setting Calculation raises
''' BeforeSettingCalc_Parse so a handler in the same assembly can parse the text and hand back a
''' ParseResult by reference. A failed result is turned into one message, built up with
''' BuildParseErrorString, and thrown, and the old expression stays in place. With no handler, or a
''' handler that leaves the result as Nothing, the text is stored without any check.
''' </summary>
Public Class CalcColumn
    Inherits ColumnBase

    Private mstrCalculation As String
    Private mblnHandleDivByZero As Boolean
    Private mblnIsVariance As Boolean
    Private mstrCustomDefaultNumberFormat As String

    ''' <summary>
    ''' Friend, so only code in this assembly can subscribe. The handler has to assign parseResult,
    ''' because the setter reads it back after the event returns.
    ''' </summary>
    Friend Event BeforeSettingCalc_Parse(ByVal calc As String, ByRef parseResult As ExpressionParser.ParseResult)

    Friend Sub New()
    End Sub

    ''' <summary>
    ''' Appends one item to a comma-separated error line. An empty string first gets the fixed
    ''' prefix, and a non-empty one gets ', '. ByRef lets the caller's local grow across calls:
    ''' adding '#' then '$' gives 'Invalid character(s) #, $'.
    ''' </summary>
    Private Sub BuildParseErrorString(ByRef errorString As String, ByVal fixedBeginChunk As String, ByVal errorChunkToAdd As String)
        If errorString = "" Then
            errorString = fixedBeginChunk
        Else
            errorString += ", "
        End If
        errorString += errorChunkToAdd
    End Sub

    <Xml.Serialization.XmlAttribute("calc")>
    Public Property Calculation As String
        Get
            Return mstrCalculation
        End Get
        Set(ByVal value As String)
            Dim ParseResult As ExpressionParser.ParseResult = Nothing
            RaiseEvent BeforeSettingCalc_Parse(value, ParseResult)
            If Not ParseResult Is Nothing AndAlso Not ParseResult.Success Then
                Dim errInvalidChars As String = ""
                Dim errInvalidCols As String = ""
                Dim errInvalidCalc As String = ""
                Dim errOpeningBrackets As String = ""
                Dim errClosingBrackets As String = ""
                For Each objParseError As ExpressionParser.ParseError In ParseResult.Errors
                    If objParseError.Type = ExpressionParser.ParseError.ErrorType.InvalidCharacter Then
                        ' A comma is shown as [,] so it cannot be confused with the ', ' that
                        ' separates the listed characters.
                        If objParseError.ErrorData = "," Then
                            BuildParseErrorString(errInvalidChars, LangResource.GetResValue("DALBENO_CALCCOLUMN_INVALID_CHARACTERS", "Invalid character(s) "), "[" & objParseError.ErrorData & "]")
                        Else
                            BuildParseErrorString(errInvalidChars, LangResource.GetResValue("DALBENO_CALCCOLUMN_INVALID_CHARACTERS", "Invalid character(s) "), objParseError.ErrorData)
                        End If
                    End If
                    If objParseError.Type = ExpressionParser.ParseError.ErrorType.InvalidOperand Then
                        BuildParseErrorString(errInvalidCols, LangResource.GetResValue("DALBENO_CALCCOLUMN_INVALID_COLUMNS", "Invalid column(s) "), objParseError.ErrorData)
                    End If
                    ' Both error kinds map to the same fixed message, so repeats just overwrite
                    ' it.
                    If objParseError.Type = ExpressionParser.ParseError.ErrorType.MissingOperand _
                        Or objParseError.Type = ExpressionParser.ParseError.ErrorType.InvalidExpression Then
                        errInvalidCalc = LangResource.GetResValue("DALBENO_CALCCOLUMN_INVALID_CALCULATION", "Invalid calculation")
                    End If
                    ' Bracket messages are assigned, not appended, so if several such errors
                    ' arrive only the count from the last one is shown.
                    If objParseError.Type = ExpressionParser.ParseError.ErrorType.MissingClosingBrackets Then
                        errClosingBrackets = String.Format(LangResource.GetResValue("DALBENO_CALCCOLUMN_MISSING_CLOSING_BRACKETS", "Missing {0} closing bracket(s)"), objParseError.ErrorData)
                    End If
                    If objParseError.Type = ExpressionParser.ParseError.ErrorType.MissingOpeningBrackets Then
                        errOpeningBrackets = String.Format(LangResource.GetResValue("DALBENO_CALCCOLUMN_MISSING_OPENING_BRACKETS", "Missing {0} opening bracket(s)"), objParseError.ErrorData)
                    End If
                Next
                ' Every failed parse throws, even when none of the error types above matched. Each
                ' of the four later sections is preceded by two line breaks, so empty sections
                ' appear as blank lines.
                Throw New ColumnCalculationInvalidException(errInvalidCalc _
                                           & vbNewLine + vbNewLine + errInvalidChars _
                                           & vbNewLine + vbNewLine + errInvalidCols _
                                           & vbNewLine + vbNewLine + errOpeningBrackets _
                                           & vbNewLine + vbNewLine + errClosingBrackets)
            Else
                mstrCalculation = value
            End If
        End Set
    End Property

    <Xml.Serialization.XmlAttribute("handledivbyzero")>
    Public Property HandleDivByZero As Boolean
        Get
            Return mblnHandleDivByZero
        End Get
        Set(ByVal value As Boolean)
            mblnHandleDivByZero = value
        End Set
    End Property

    <Xml.Serialization.XmlAttribute("customdefaultnumberformat")>
    Public Property CustomDefaultNumberFormat As String
        Get
            Return mstrCustomDefaultNumberFormat
        End Get
        Set(ByVal value As String)
            mstrCustomDefaultNumberFormat = value
        End Set
    End Property

    <Xml.Serialization.XmlAttribute("isvariance")>
    Public Property IsVariance As Boolean
        Get
            Return mblnIsVariance
        End Get
        Set(ByVal value As Boolean)
            mblnIsVariance = value
        End Set
    End Property
End Class
