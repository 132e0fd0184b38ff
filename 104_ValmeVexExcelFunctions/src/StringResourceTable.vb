''' <summary>
''' Loads and manages localized strings used by ExcelFunctions
''' </summary>
Class StringResourceTable
    ''' <summary>
    ''' Keys are stored upper-cased, so lookups ignore case.
    ''' </summary>
    Private Shared _stringtable As Dictionary(Of String, String) = New Dictionary(Of String, String)
    Private Shared _languageCode As String

    ''' <summary>
    ''' Load and concatenate strings dictionary
    ''' </summary>
    ''' <param name="languageCode">Language code to set</param>
    ''' <param name="strings">Strings with resource key KVPs to add</param>
    ''' <remarks></remarks>
    Friend Shared Sub Load(languageCode As String, strings As List(Of KeyValuePair(Of String, String)))
        ' Clearing also drops the default English strings from the shared constructor, so IDs
        ' missing from the new list resolve to "MISSING RESOURCE:".
        _stringtable.Clear()
        _languageCode = languageCode
        For Each s In strings
            Add(s.Key, s.Value)
        Next
    End Sub

    ''' <summary>
    ''' Get a string resource value by its resource ID
    ''' </summary>
    ''' <param name="resourceID">Resource ID for string resource</param>
    ''' <param name="replacePlaceHoldersWithValues">optional array of strings to replace in the original string template before returning. the nth element in this array will replace the %n occurrence in the template string</param>
    ''' <returns><c>String</c></returns>
    ''' <remarks></remarks>
    Friend Shared Function GetStringByResourceID(resourceID As String, ParamArray replacePlaceHoldersWithValues() As String) As String
        ' A null or empty ID returns this marker text instead of throwing.
        If String.IsNullOrEmpty(resourceID) Then
            Return "BLANK_RESOURCE_ID"
        End If

        Dim key = StringResourceTable.GetKey(resourceID)
        Dim val As String = ""
        ' An empty stored value counts as missing, and no placeholders are replaced for it.
        If _stringtable.TryGetValue(key, val) AndAlso Not String.IsNullOrEmpty(val) Then
            ' Stored text holds the literal two-character sequences \n and \r; these become real
            ' line breaks.
            val = val.Replace("\n", vbLf)
            val = val.Replace("\r", vbCr)

            If replacePlaceHoldersWithValues IsNot Nothing Then
                For i = replacePlaceHoldersWithValues.Length - 1 To 0 Step -1

                    ' Placeholders are one-based: element 0 replaces %1, element 1 replaces %2.
                    val = val.Replace("%" & CStr(i + 1), replacePlaceHoldersWithValues(i))
                Next
            End If
        End If
        If String.IsNullOrEmpty(val) Then
            val = "MISSING RESOURCE: " & key
        End If
        Return val
    End Function

    Public Shared ReadOnly Property LanguageCode As String
        Get
            Return _languageCode
        End Get
    End Property

    Shared Sub New()
        'load default english strings when the string resource is created
        Dim defstrres = DefaultEnglishStrings.GetStrings
        For Each key In defstrres.Keys
            Add(key, defstrres(key))
        Next
    End Sub

    Private Shared Function GetKey(resourceID As String) As String
        Return resourceID.ToUpper
    End Function

    ''' <summary>
    ''' Dictionary.Add throws on a duplicate key, and IDs differing only by case are duplicates
    ''' here.
    ''' </summary>
    Private Shared Sub Add(resourceID As String, value As String)
        If String.IsNullOrEmpty(resourceID) Then
            Return
        End If

        _stringtable.Add(GetKey(resourceID), value)
    End Sub
End Class
