Public Class SafeIDMaker

    Shared Function GetSafeID(ByVal originalID As String) As String
        Dim bstrTempID As String = ""

        If IsNumeric(Left$(originalID, 1)) Then bstrTempID = "_"

        For Counter = 0 To Len(originalID) - 1
            Dim chrC As String = originalID.Chars(Counter)
            ' If the character in the ID is not a letter and not a number, 
            ' then change it to an underscore character.
            If (Asc(chrC) >= 97 And Asc(chrC) <= 122) Or (Asc(chrC) >= 65 And Asc(chrC) <= 90) Or (Asc(chrC) >= 48 And Asc(chrC) <= 57) Then
                bstrTempID = bstrTempID & chrC
            Else
                bstrTempID = bstrTempID & "_"
            End If
        Next
        Return bstrTempID
    End Function

End Class
