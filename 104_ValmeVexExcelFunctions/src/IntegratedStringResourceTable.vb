Public Class IntegratedStringResourceTable
    Private Shared _stringtable As New Dictionary(Of String, String)
    Private Shared _languageCode As String

    Friend Shared ReadOnly Property LanguageCode() As String
        Get
            Return _languageCode
        End Get
    End Property

    Friend Shared Sub Load(languageCode As String, strings As List(Of KeyValuePair(Of String, String)))
        ' The table is cleared before refilling, so an Add that throws part way leaves it partly
        ' filled with the new language code already set; two IDs differing only in case, such as
        ' "abc" and "ABC", make Add throw.
        _stringtable.Clear()
        _languageCode = languageCode
        For Each kv In strings
            Add(kv.Key, kv.Value)
        Next
    End Sub

    ''' <summary>
    ''' Every store and lookup passes through here, so resource IDs act case-insensitively.
    ''' </summary>
    Private Shared Function GetKey(resourceID As String) As String
        Return resourceID.ToUpper()
    End Function

    Private Shared Sub Add(resourceID As String, value As String)
        ' Null or empty IDs are skipped without error.
        If Not String.IsNullOrEmpty(resourceID) Then
            _stringtable.Add(GetKey(resourceID), value)
        End If
    End Sub

    Public Shared Function GetStringByResourceID(resourceID As String, ParamArray replacePlaceHoldersWithValues As String()) As String
        If String.IsNullOrEmpty(resourceID) Then
            Return ""
        End If
        Dim searchKey As String = IntegratedStringResourceTable.GetKey(resourceID)
        ' Default for an unknown ID: "err_x" returns "MISSING RESOURCE: ERR_X", with no
        ' placeholder replacement.
        Dim resourceValue As String = "MISSING RESOURCE: " & searchKey
        Dim storedValue As String = Nothing
        If _stringtable.TryGetValue(searchKey, storedValue) Then
            resourceValue = storedValue
            If Not String.IsNullOrEmpty(resourceValue) Then
                resourceValue = resourceValue.Replace("\n", vbLf)
                resourceValue = resourceValue.Replace("\r", vbCr)
                If replacePlaceHoldersWithValues IsNot Nothing Then
                    ' Runs from the highest index down so that %10 is replaced before %1; in
                    ' forward order "%10" would lose its "%1" prefix to the first value and leave
                    ' a stray 0.
                    For i = replacePlaceHoldersWithValues.Length - 1 To 0 Step -1
                        resourceValue = resourceValue.Replace("%" & CStr(i + 1), replacePlaceHoldersWithValues(i))
                    Next
                End If
            End If
        End If

        Return resourceValue
    End Function

    Friend Shared Function ReplaceTemplateStringResourceID(template As String) As String
        Dim templateReturn As String = template
        For Each key In _stringtable.Keys
            ' Keys are stored upper-cased, so markers must spell the ID in upper case. Values go
            ' in raw, without \n conversion or %n filling.
            templateReturn = templateReturn.Replace("@@STRINGRESOURCE:" & key & "@@", _stringtable.Item(key))
        Next
        Return templateReturn
    End Function
End Class

Public Class GlobalResourceForOtherDesignerDLLs
    Public Function GetResValue(Key As String, DefaultValue As String) As String
        ' Reads through StringResourceTable rather than the table above. A null or empty result
        ' falls back to DefaultValue, and any literal \r\n pair becomes the platform newline.
        Dim resourceValue As String = StringResourceTable.GetStringByResourceID(Key)
        If Not String.IsNullOrEmpty(resourceValue) Then
            resourceValue = resourceValue.Replace("\r\n", vbNewLine)
        Else
            resourceValue = DefaultValue
        End If
        Return resourceValue
    End Function
End Class
