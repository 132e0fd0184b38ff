Module StringUtilities

    ''' <summary>
    ''' The return value is an Object holding a String, and Nothing becomes "".
    ''' </summary>
    Friend Function SafeValToString(val As Object)
        Dim result As Object
        If val Is Nothing Then
            result = ""
        Else
            result = val.ToString()
        End If

        Return result
    End Function

    Friend Function SafeValToStringUpper(val As Object)
        Dim result As Object
        If val Is Nothing Then
            result = ""
        Else
            result = val.ToString().ToUpper()
        End If

        Return result
    End Function

    Private Function GetSubStringPositions(searchFor As String, searchIn As String) As List(Of Integer)

        Dim result As New List(Of Integer)()
        Dim searchInLength As Integer = 0

        If String.IsNullOrEmpty(searchIn) OrElse String.IsNullOrEmpty(searchFor) Then
            Return result
        Else
            searchInLength = searchIn.Length()
            Dim fromPos As Integer = 0
            Dim foundPos As Integer
            Do While True
                ' The search resumes after the whole match, so positions never overlap. An empty
                ' input returns an empty list.
                foundPos = searchIn.IndexOf(searchFor, fromPos)
                If foundPos < 0 Then
                    Exit Do
                End If
                result.Add(foundPos)
                fromPos = foundPos + searchFor.Length()
                If fromPos > searchInLength Then
                    Exit Do
                End If
            Loop
            Return result
        End If

    End Function

    Friend Function GetCSVStringAsListOfValues(csvString As String) As List(Of String)
        Dim result As List(Of String) = Nothing
        If _csvValueLists Is Nothing Then
            _csvValueLists = New Dictionary(Of String, List(Of String))
        End If
        ' A Nothing key is never looked up, since the dictionary rejects it. Null falls through to
        ' the empty-string branch.
        If csvString Is Nothing OrElse Not _csvValueLists.TryGetValue(csvString, result) Then
            'create empty list for holding the result
            Dim consecutiveCommasPositions As List(Of Integer) = New List(Of Integer)
            Dim commaPositions As List(Of Integer) = New List(Of Integer)
            Dim csvStringLength As Integer = 0
            result = New List(Of String)
            If String.IsNullOrEmpty(csvString) Then
                'no need for more checks, add an empty string to the list and return
                result.Add("")
            Else
                'initialize variables with values we will need for checking later on
                csvStringLength = csvString.Length()
                ' Pairs are found without overlap, so ",,," yields one pair at its start and its
                ' third comma stays a separator. For example, "a,,,b" gives "a," and "b".
                consecutiveCommasPositions = GetSubStringPositions(",,", csvString)
                commaPositions = GetSubStringPositions(",", csvString)
                'remove duplicate numbers from commaPositions
                Dim posRemoved As Boolean
                Do
                    posRemoved = False
                    For i = 0 To commaPositions.Count() - 1
                        For j = 0 To consecutiveCommasPositions.Count() - 1
                            ' A comma is dropped when it falls on either character of a ",," pair.
                            ' Both loops restart after each removal because the indices shift. For
                            ' example, "a,,b,c" has a pair at [1] and commas at [1,2,4], which
                            ' become [4].
                            If (commaPositions(i) >= consecutiveCommasPositions(j)) AndAlso (commaPositions(i) <= consecutiveCommasPositions(j) + ",,".Length() - 1) Then
                                commaPositions.RemoveAt(i)
                                posRemoved = True
                                Exit For
                            End If
                        Next
                        If posRemoved Then
                            Exit For
                        End If
                    Next
                Loop While posRemoved
                'now commaPositions contains only the comma positions that are not inside consecutive commas
                'loop trough commaPositions, get each substring and add it to the return collection it, needs special checks if it is 1st one or last one
                Dim toAdd As String = ""
                If commaPositions.Count() = 0 Then
                    'we only have consecutive commas so just un-escape and return 1 value with no commas in it
                    toAdd = csvString.Replace(",,", ",")
                    result.Add(toAdd)
                Else
                    Dim startOfString As Integer = 0
                    For i = 0 To commaPositions.Count() - 1
                        ' A leading comma yields an empty first value, and the next value starts
                        ' at index 1.
                        If commaPositions(i) = 0 Then
                            'means we have a comma at the start of the string, current value is empty,
                            'and the next CSV item starts on this same position
                            toAdd = ""
                            startOfString = ",".Length
                        Else
                            toAdd = csvString.Substring(startOfString, commaPositions(i) - startOfString)
                            startOfString = commaPositions(i) + ",".Length
                        End If
                        'un-escape double commas in substring

                        toAdd = toAdd.Replace(",,", ",")
                        result.Add(toAdd)

                        ' After the last separator, the rest of the string is the final value. A
                        ' trailing comma gives an empty one.
                        If i = commaPositions.Count() - 1 Then
                            'at the end, add last item if necessary
                            If commaPositions(i) = csvStringLength - ",".Length Then
                                'means we have a comma at the end of the string, current value is empty
                                toAdd = ""
                            Else
                                'we have the final item that goes until the end of the string
                                toAdd = csvString.Substring(commaPositions(i) + ",".Length)
                            End If
                            'un-escape double commas in substring
                            toAdd = toAdd.Replace(",,", ",")

                            result.Add(toAdd)
                        End If
                    Next
                End If
                'remove empty strings from result
                If result.Count() > 1 Then
                    Dim newResult As New List(Of String)
                    For Each item In result
                        If (Not String.IsNullOrEmpty(item)) Then
                            newResult.Add(item)
                        End If
                    Next
                    result = newResult
                    If result.Count() = 0 Then
                        result.Add("")
                    End If
                End If
                ' The cached list is the same instance returned now and on later calls, so callers
                ' must not modify it. Null and empty input are never cached.
                _csvValueLists.Add(csvString, result)
            End If
        End If
        Return result
    End Function

    Friend Function GetCSVStringAsObjectArray(csvString As String) As Object()
        ' ToArray builds a new array on every call, so changes to it leave the cached list
        ' untouched.
        Dim result As Object() = GetCSVStringAsListOfValues(csvString).Select(Function(x) CType(x, Object)).ToArray()

        Return result
    End Function

    ''' <summary>
    ''' The cache is created on first use. Entries are never removed here, so there is one per
    ''' distinct non-empty input.
    ''' </summary>
    Private _csvValueLists As Dictionary(Of String, List(Of String))

End Module
