''' <summary>
''' Operand that matches account numbers by prefix, where '?' matches any single character and "*"
''' matches everything. Letters compare without regard to case.
''' </summary>
Friend Class GLFullOrPartAccountNumber
    Inherits GLLinkOperand

    Public Sub New(     text As String,
                        fullOrPartAccountNumber As String
                    )
        mstrFullOrPartAccountNumber = fullOrPartAccountNumber
        mblnHasWildCard = False
        ' An empty or Nothing number, a "*", or a number that contains '?' is flagged as a
        ' wildcard.
        If String.IsNullOrEmpty(fullOrPartAccountNumber) Then
            mblnHasWildCard = True
        ElseIf Not String.IsNullOrEmpty(fullOrPartAccountNumber) Then
            mblnHasWildCard = fullOrPartAccountNumber.Contains("?") OrElse fullOrPartAccountNumber = "*"
        End If
        Me.Text = text
    End Sub

    Public ReadOnly Property FullOrPartAccountNumber As String
        Get
            Return mstrFullOrPartAccountNumber
        End Get
    End Property

    Public ReadOnly Property HasWildcard As Boolean
        Get
            Return mblnHasWildCard
        End Get
    End Property

    Public Function IsMatch(accountNumber As String) As Boolean
        Dim match As Boolean = False
        ' An empty pattern also matches every non-Nothing account, because the prefix check has no
        ' characters to compare. For example, "41??" matches "4105-200".
        If Me.FullOrPartAccountNumber = "*" Then
            match = True
        Else
            match = AccountMatcher.StartsWithPatternCaseInsensitive(accountNumber, Me.FullOrPartAccountNumber)
        End If
        Return match
    End Function

    Public Overrides ReadOnly Property UsageString As String
        Get
            Return Me.FullOrPartAccountNumber
        End Get
    End Property

    Private mstrFullOrPartAccountNumber As String
    Private mblnHasWildCard As Boolean
End Class
