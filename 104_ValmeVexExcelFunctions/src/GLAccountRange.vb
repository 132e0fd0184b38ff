''' <summary>
''' Operand for a from/to account range. Each segment of the account must lie between the matching
''' from and to segments.
''' </summary>
Public Class GLAccountRange
    Inherits GLLinkOperand

    Public Sub New( text As String,
                    fromFullOrPartAccountNumber As String,
                    toFullOrPartAccountNumber As String
                 )
        mstrFromFullOrPartAccountNumber = fromFullOrPartAccountNumber
        mstrToFullOrPartAccountNumber = toFullOrPartAccountNumber
        Me.Text = text
    End Sub

    Public ReadOnly Property FromFullOrPartAccountNumber As String
        Get
            Return mstrFromFullOrPartAccountNumber
        End Get
    End Property

    Public ReadOnly Property ToFullOrPartAccountNumber As String
        Get
            Return mstrToFullOrPartAccountNumber
        End Get
    End Property

    Public Function IsMatch(accountNumber As String) As Boolean
        Return IsRangeMatch(accountNumber, Me.FromFullOrPartAccountNumber, Me.ToFullOrPartAccountNumber)
    End Function

    Public Overrides ReadOnly Property UsageString As String
        Get
            Return Me.FromFullOrPartAccountNumber & " TO " & Me.ToFullOrPartAccountNumber
        End Get
    End Property

    ''' <summary>
    ''' Splits on any character that is not a letter, digit or '?'. Char.IsLetterOrDigit accepts
    ''' Unicode letters, which is wider than AccountMatcher's ASCII tables. Example: "100-20" gives
    ''' ["100","20"] and "100--20" gives ["100","","20"]. A trailing delimiter adds no empty
    ''' segment.
    ''' </summary>
    Private Function GetSegments(accountNumber As String) As List(Of String)

        'get list of account segments from an account number
        Dim lstSegments As New List(Of String)
        Dim objActual As New System.Text.StringBuilder

        If String.IsNullOrEmpty(accountNumber) Then
            Return lstSegments
        End If

        'loop through each char in account number string.
        'collect (aggregate) the chars (alphanumerics and wildcards) until you hit a delimiter (anything but an alphanumeric or wildcard)
        'then you have a segment: push it on to the segments list and reset
        For i As Integer = 0 To accountNumber.Length - 1
            If Char.IsLetterOrDigit(accountNumber(i)) OrElse accountNumber(i) = "?"c Then
                'char is alphanumeric or wildcard
                objActual.Append(accountNumber, i, 1)
            Else
                'not alphanumeric or wildcard... must be delimiter 
                lstSegments.Add(objActual.ToString())
                objActual.Length = 0
            End If
        Next i

        'push the last segment onto list
        If objActual.Length > 0 Then
            lstSegments.Add(objActual.ToString())
        End If

        Return lstSegments
    End Function

    Private Function IsSegmentRangeMatch(accountSegment As String, fromSegment As String, toSegment As String) As Boolean

        If String.IsNullOrEmpty(accountSegment) OrElse String.IsNullOrEmpty(fromSegment) OrElse String.IsNullOrEmpty(toSegment) Then
            Return False
        End If

        ' Segments of different length never match, so "100" is never inside "1000" to "1999".
        If fromSegment.Length <> toSegment.Length Then
            'Both the "from segment" and "to segment" must match!
            Return False
        End If
        If accountSegment.Length <> fromSegment.Length Then
            'Both the account segment and the from/to segments must match!
            Return False
        End If
        ' Under Option Compare Binary '0' < 'A' < 'Z', so a '?' read as '0' below and 'Z' above
        ' accepts digits and letters alike. Example: "1B" lies between "10" and "1Z".
        Return accountSegment.ToUpper >= fromSegment.Replace("?", "0").ToUpper AndAlso accountSegment.ToUpper <= toSegment.Replace("?", "Z").ToUpper
    End Function

    Private Function IsRangeMatch(accountNumber As String, rangeFrom As String, rangeTo As String) As Boolean

        If String.IsNullOrEmpty(accountNumber) OrElse String.IsNullOrEmpty(rangeFrom) OrElse String.IsNullOrEmpty(rangeTo) Then
            'We should never get here, but just in case...
            Return False
        End If
        Dim match As Boolean = False
        Dim segmentsAcct As List(Of String) = GetSegments(accountNumber)
        Dim segmentsFrom As List(Of String) = GetSegments(rangeFrom)
        Dim segmentsTo As List(Of String) = GetSegments(rangeTo)

        If segmentsFrom.Count <> segmentsTo.Count Then
            'The From and the To ranges MUST match in the number of segments (Account Structure)
            Return False
        End If
        ' Extra trailing account segments are not checked, so range "100-20" to "199-29" matches
        ' "150-25-7". Each segment is tested on its own, so "150-30" fails on its second segment.
        If segmentsAcct.Count < segmentsFrom.Count Then
            'No match if the account being evaluated has fewer segments than the From and To ranges
            Return False
        End If
        'If we make it past the above if blocks, then the segment counts are good for continuing.
        match = True
        For i As Integer = 0 To segmentsFrom.Count - 1
            match = match And IsSegmentRangeMatch(segmentsAcct(i), segmentsFrom(i), segmentsTo(i))
            If match = False Then
                Exit For
            End If
        Next i
        Return match
    End Function

    Private mstrFromFullOrPartAccountNumber As String
    Private mstrToFullOrPartAccountNumber As String
End Class
