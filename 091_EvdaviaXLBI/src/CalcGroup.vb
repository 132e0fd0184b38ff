''' <summary>
''' Describes a calculated row group whose expression combines other groups. It also carries a name,
''' a type tag that defaults to "calc", sign and divide-by-zero flags and a number format, all
''' mapped to XML attributes. Assigning Calculation raises BeforeSettingCalc_Parse so a subscriber
''' can parse the text and return the result by reference. A failed result becomes a
''' GroupCalculationInvalidException whose text groups the errors by kind, and the previous
''' expression is kept. When nobody sets the result, the value is stored without validation.
''' </summary>
Public Class CalcGroup
    Inherits RowGroupBase

    Private mstrName As String
    ''' <summary>
    ''' Defaults to "calc" and is serialized as the type attribute; the setter accepts any string.
    ''' </summary>
    Private mstrType As String = "calc"
    Private mstrCalc As String
    Private mblnHandleDivByZero As Boolean
    Private mblnSwitchSign As Boolean
    Private mstrCustomDefaultNumberFormat As String

    ''' <summary>
    ''' The result argument is ByRef and starts as Nothing, so only a handler that assigns it turns
    ''' validation on.
    ''' </summary>
    Friend Event BeforeSettingCalc_Parse(ByVal calc As String, ByRef parseResult As ExpressionParser.ParseResult)

    ''' <summary>
    ''' A new instance has no handler attached. When the XML serializer creates one and then sets
    ''' Calculation, that value is therefore stored without being parsed.
    ''' </summary>
    Public Sub New()
    End Sub

    <Xml.Serialization.XmlAttribute("name")>
    Public Property Name() As String
        Get
            Return mstrName
        End Get
        Set(ByVal Value As String)
            mstrName = Value
        End Set
    End Property

    <Xml.Serialization.XmlAttribute("calc")>
    Public Property Calculation As String
        Get
            Return mstrCalc
        End Get
        Set(ByVal value As String)
            Dim ParseResult As ExpressionParser.ParseResult = Nothing
            RaiseEvent BeforeSettingCalc_Parse(value, ParseResult)
            If Not ParseResult Is Nothing AndAlso Not ParseResult.Success Then
                Dim errInvalidChars As String = ""
                Dim errInvalidGroups As String = ""
                Dim errInvalidCalc As String = ""
                Dim errOpeningBrackets As String = ""
                Dim errClosingBrackets As String = ""
                For Each objParseError As ExpressionParser.ParseError In ParseResult.Errors
                    If objParseError.Type = ExpressionParser.ParseError.ErrorType.InvalidCharacter Then
                        ' Commas are shown in brackets so they stay distinct from the ', '
                        ' separator. For example, '#' then ',' gives 'Invalid character(s) #,
                        ' [,]'.
                        If objParseError.ErrorData = "," Then
                            BuildParseErrorString(errInvalidChars, LangResource.GetResValue("DALBENO_CALCGROUP_INVALID_CHARACTERS", "Invalid character(s) "), "[" & objParseError.ErrorData & "]")
                        Else
                            BuildParseErrorString(errInvalidChars, LangResource.GetResValue("DALBENO_CALCGROUP_INVALID_CHARACTERS", "Invalid character(s) "), objParseError.ErrorData)
                        End If
                    End If
                    ' Operands the parser did not recognize are reported as group names, collected
                    ' into one comma-joined list.
                    If objParseError.Type = ExpressionParser.ParseError.ErrorType.InvalidOperand Then
                        BuildParseErrorString(errInvalidGroups, LangResource.GetResValue("DALBENO_CALCGROUP_INVALID_GROUPS", "Invalid group(s) "), objParseError.ErrorData)
                    End If
                    If objParseError.Type = ExpressionParser.ParseError.ErrorType.MissingOperand _
                        Or objParseError.Type = ExpressionParser.ParseError.ErrorType.InvalidExpression Then
                        errInvalidCalc = LangResource.GetResValue("DALBENO_CALCGROUP_INVALID_CALCULATION", "Invalid calculation")
                    End If
                    ' The bracket count comes from ErrorData and is formatted into the message. A
                    ' later error of the same kind replaces an earlier one.
                    If objParseError.Type = ExpressionParser.ParseError.ErrorType.MissingClosingBrackets Then
                        errClosingBrackets = String.Format(LangResource.GetResValue("DALBENO_CALCGROUP_MISSING_CLOSING_BRACKETS", "Missing {0} closing bracket(s)"), objParseError.ErrorData)
                    End If
                    If objParseError.Type = ExpressionParser.ParseError.ErrorType.MissingOpeningBrackets Then
                        errOpeningBrackets = String.Format(LangResource.GetResValue("DALBENO_CALCGROUP_MISSING_OPENING_BRACKETS", "Missing {0} opening bracket(s)"), objParseError.ErrorData)
                    End If
                Next
                ' Thrown for any failed result, leaving mstrCalc unchanged. The
                ' invalid-calculation line comes first, and each following section is set off by a
                ' blank line whether or not it has text.
                Throw New GroupCalculationInvalidException(errInvalidCalc _
                                           & vbNewLine + vbNewLine + errInvalidChars _
                                           & vbNewLine + vbNewLine + errInvalidGroups _
                                           & vbNewLine + vbNewLine + errOpeningBrackets _
                                           & vbNewLine + vbNewLine + errClosingBrackets)
            Else
                mstrCalc = value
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

    <Xml.Serialization.XmlAttribute("switchsign")>
    Public Property SwitchSign As Boolean
        Get
            Return mblnSwitchSign
        End Get
        Set(ByVal value As Boolean)
            mblnSwitchSign = value
        End Set
    End Property

    <Xml.Serialization.XmlAttribute("type")>
    Public Property Type As String
        Get
            Return mstrType
        End Get
        Set(ByVal Value As String)
            mstrType = Value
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

    ''' <summary>
    ''' ByRef accumulator: an empty string gets the prefix, a non-empty one gets ', ', and then the
    ''' item is appended. Three items a, b and c therefore produce 'prefix a, b, c'.
    ''' </summary>
    Private Sub BuildParseErrorString(ByRef errorString As String, ByVal fixedBeginChunk As String, ByVal errorChunkToAdd As String)
        If errorString = "" Then
            errorString = fixedBeginChunk
        Else
            errorString += ", "
        End If
        errorString += errorChunkToAdd
    End Sub

End Class
