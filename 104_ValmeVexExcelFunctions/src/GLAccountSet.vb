' Represents a named account set whose expression text is parsed into a GLLinkExpression and
' evaluated as an operand inside another GL link expression. Validity is rechecked by reparsing
' the current text each time IsValid is read. Evaluate depends on this: it asserts validity first,
' which refreshes the parsed expression, and then evaluates that expression with the caller's
' operand callback.
Imports System

Public Class GLAccountSet
    Inherits GLLinkOperand

    ''' <summary>
    ''' public parameterless constructor needed for serialization as doc xmlconfig file
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Parses the expression right away. A parse failure is not thrown here but shows up later
    ''' through IsValid or Evaluate.
    ''' </summary>
    Public Sub New(     text As String,
                        accountSetName As String,
                        accountSetDescription As String,
                        accountSetExpressionText As String
                     )
        mstrAccountSetName = accountSetName
        mstrAccountSetDescription = accountSetDescription
        mstrAccountSetExpressionText = accountSetExpressionText
        mobjAccountSetExpression = New GLLinkExpression(mstrAccountSetExpressionText)
        Me.Text = text
    End Sub

    Public Property AccountSetName As String
        Get
            Return mstrAccountSetName
        End Get
        Set(accountSetName As String)
            mstrAccountSetName = accountSetName
        End Set
    End Property

    Public Property AccountSetDescription As String
        Get
            Return mstrAccountSetDescription
        End Get
        Set(accountSetDescription As String)
            mstrAccountSetDescription = accountSetDescription
        End Set
    End Property


    Public Property AccountSetExpressionText As String
        Get
            Return mstrAccountSetExpressionText
        End Get
        Set(accountSetExpressionText As String)
            mstrAccountSetExpressionText = accountSetExpressionText
        End Set
    End Property

    ''' <summary>
    ''' Reading this property has a side effect: it replaces the cached expression with a fresh
    ''' parse of AccountSetExpressionText. As a result, Evaluate uses text changed through the
    ''' setter or loaded after the parameterless constructor. XmlIgnore keeps this property out of
    ''' the serialized form.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> _
    Public ReadOnly Property IsValid As Boolean
        Get
            mobjAccountSetExpression = New GLLinkExpression(mstrAccountSetExpressionText)
            Return mobjAccountSetExpression.IsValid
        End Get
    End Property

    Private Sub AssertExpressionValid()
        If Not IsValid Then _
            Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_ACCOUNT_SET_INVALID_GLLINK_EXPRESSION", AccountSetName))
    End Sub

    Public Function Evaluate(gllinkOperandEvaluate As Func(Of GLLinkOperand, Double)) As Double
        AssertExpressionValid()
        Return mobjAccountSetExpression.Evaluate(gllinkOperandEvaluate)
    End Function

    Public Overrides ReadOnly Property UsageString As String
        Get
            Return "SET(" & AccountSetName & ")"
        End Get
    End Property

    ''' <summary>
    ''' Builds a throwaway instance only so that the "SET(name)" format comes from UsageString.
    ''' </summary>
    Friend Shared Function GetUsageString(accountSetName As String) As String
        Dim tmpAccountSet As New GLAccountSet("", accountSetName, "", "100")
        Return tmpAccountSet.UsageString
    End Function

    Private mstrAccountSetName As String
    Private mstrAccountSetDescription As String
    Private mstrAccountSetExpressionText As String
    Private mobjAccountSetExpression As GLLinkExpression
End Class
