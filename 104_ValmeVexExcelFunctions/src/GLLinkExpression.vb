''' <summary>
''' Parses a GL link expression once, at construction, and keeps the parse result and the expression
''' tree for later evaluation. IsValid and the error properties report the result, and Evaluate
''' refuses to walk the tree unless the parse was valid.
''' </summary>
Public Class GLLinkExpression
    Public Sub New(GLLinkExpressionText As String)
        mstrGLLinkExpressionText = GLLinkExpressionText
        Dim tmpScanner As New Scanner
        tmpScanner.Scan(GLLinkExpressionText)
        mobjParser = New Parser
        ' Parse receives the tree field along with the text. It returns the result code that
        ' IsValid, ParseResult and AssertExpressionValid inspect.
        mParseResult = mobjParser.Parse(GLLinkExpressionText, mobjGLLinkExpressionTree)
    End Sub

    Public ReadOnly Property LinkText As String
        Get
            Return mstrGLLinkExpressionText
        End Get
    End Property

    Public ReadOnly Property IsValid As Boolean
        Get
            Return mParseResult = Parser.ParseResult.Valid
        End Get
    End Property

    Friend ReadOnly Property ParseResult As Parser.ParseResult
        Get
            Return mParseResult
        End Get
    End Property

    Public ReadOnly Property ParseErrorPosition As Integer
        Get
            Return mobjParser.ParseErrorPosition
        End Get
    End Property

    ''' <summary>
    ''' Each specific parse failure maps to its own resource message. Any other invalid result gets
    ''' the general message, filled with the link text, the lowercased result name and the error
    ''' position.
    ''' </summary>
    Private Sub AssertExpressionValid()
        If Not IsValid Then
            If mParseResult = Parser.ParseResult.InvalidBrackets Then
                Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_PARSE_GLLINK_INVALIDBRACKETS"))
            ElseIf mParseResult = Parser.ParseResult.InvalidSET Then
                Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_PARSE_GLLINK_INVALIDACCOUNTSET"))
            ElseIf mParseResult = Parser.ParseResult.InvalidRange Then
                Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_PARSE_GLLINK_INVALIDACCOUNTRANGE"))
            ElseIf mParseResult = Parser.ParseResult.InvalidExpression Then
                Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_PARSE_GLLINK_INVALIDMATHEXPRESSION"))
            ElseIf mParseResult = Parser.ParseResult.InvalidChars Then
                Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_PARSE_GLLINK_INVALIDCHARACTER"))
            Else
                Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_PARSE_GLLINK_INVALIDGENERAL",
                                                    Me.LinkText, Me.ParseResult.ToString.ToLower, CStr(Me.ParseErrorPosition)))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Throws before touching the tree when the parse failed, so callers see the parse error rather
    ''' than a failure during evaluation.
    ''' </summary>
    Public Function Evaluate(gllinkOperandEvaluate As Func(Of GLLinkOperand, Double)) As Double
        AssertExpressionValid()
        Return mobjGLLinkExpressionTree.Evaluate(gllinkOperandEvaluate)
    End Function

    Private mstrGLLinkExpressionText As String
    Private mobjGLLinkExpressionTree As GLLinkExpressionTree
    Private mobjParser As New Parser
    Private mParseResult As Parser.ParseResult
End Class
