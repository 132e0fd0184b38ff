''' <summary>
''' Reads a resource file of comma-separated lines into key/value pairs, taking the first column as
''' the key and the second as the value. GetStringsFromCSVResourceFile splits the file into lines
''' and hands each one to GetCSVLineParts, a character-by-character parser that honours
''' double-quoted fields and doubled quotes inside them.
''' </summary>
Friend Class StringResourceLoader
    Private Function GetCSVLineParts(csvLine As String) As List(Of String)
        Dim lineParts As New List(Of String)
        Dim currentCSVValue As String = ""
        Dim inEmbeddedStringSection As Boolean = False
        ' An empty line yields no parts, so the caller skips it.
        If String.IsNullOrEmpty(csvLine) Then
            Return lineParts
        End If
        ' Example: KEY,"a ""b"", c" gives the two parts KEY and a "b", c, because the comma inside
        ' quotes is kept as text.
        For i = 0 To csvLine.Length - 1
            If csvLine(i) = "," AndAlso Not inEmbeddedStringSection Then
                lineParts.Add(currentCSVValue)
                currentCSVValue = ""
                inEmbeddedStringSection = False
            ElseIf (currentCSVValue = "" AndAlso Not inEmbeddedStringSection AndAlso csvLine(i) = Chr(34)) Then
                inEmbeddedStringSection = True
            Else
                If (inEmbeddedStringSection AndAlso csvLine(i) = Chr(34)) Then
                    ' Inside quotes, a doubled quote adds one quote and the index skips the
                    ' second. Visual Basic allows changing the For variable, and the loop
                    ' continues from the new value.
                    If inEmbeddedStringSection AndAlso i + 1 < csvLine.Length AndAlso
                      csvLine(i + 1) = Chr(34) Then
                        currentCSVValue &= Chr(34)
                        i += 1
                        Continue For
                    End If
                End If
                ' A closing quote followed by a comma ends the field and skips that comma, so the
                ' comma is not read as the start of an empty field.
                If (inEmbeddedStringSection AndAlso csvLine(i) = Chr(34)) AndAlso inEmbeddedStringSection AndAlso
                  i + 1 < csvLine.Length AndAlso csvLine(i + 1) <> Chr(34) Then
                    lineParts.Add(currentCSVValue)
                    currentCSVValue = ""
                    inEmbeddedStringSection = False
                    If i + 1 < csvLine.Length AndAlso
                  csvLine(i + 1) = "," Then
                        i += 1
                        Continue For
                    End If
                ElseIf (inEmbeddedStringSection AndAlso csvLine(i) = Chr(34)) AndAlso inEmbeddedStringSection And i + 1 = csvLine.Length Then
                    lineParts.Add(currentCSVValue)
                    currentCSVValue = ""
                    inEmbeddedStringSection = False
                Else
                    currentCSVValue &= csvLine(i)
                End If
            End If
            ' A trailing unquoted field is added only if non-empty: KEY, gives just KEY, which the
            ' caller drops, while KEY,"" keeps an empty value.
            If i = csvLine.Length - 1 AndAlso currentCSVValue <> "" Then
                lineParts.Add(currentCSVValue)
            End If
        Next
        Return lineParts
    End Function

    Public Function GetStringsFromCSVResourceFile(resourceCSVFile As String) As List(Of KeyValuePair(Of String, String))
        Dim stringResourceList As New List(Of KeyValuePair(Of String, String))
        'load file
        If Not IO.File.Exists(resourceCSVFile) Then
            Return stringResourceList
        End If
        Dim fileContents As String = IO.File.ReadAllText(resourceCSVFile)
        If String.IsNullOrEmpty(fileContents) Then
            Return stringResourceList
        End If
        ' CR LF pairs become single line feeds before splitting, so a value cannot span lines and
        ' breaks inside values are written as \n.
        fileContents = fileContents.Replace(vbCrLf, vbLf)
        Dim lines() As String = fileContents.Split(New String() {vbLf}, StringSplitOptions.None)
        For Each line In lines
            'parse line
            Dim lineParts As List(Of String) = GetCSVLineParts(line)
            'add to output list of KeyValuePairs
            If lineParts.Count >= 2 Then
                stringResourceList.Add(New KeyValuePair(Of String, String)(lineParts(0), lineParts(1)))
            End If
        Next
        Return stringResourceList
    End Function
End Class
