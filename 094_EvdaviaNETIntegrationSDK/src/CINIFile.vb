''' <summary>
''' Reads the settings of an INI file: [Section] headers and Key=Value lines, names compared
''' without regard to case, lines starting with ; ignored. The file is read when the object is made.
''' </summary>
Public Class CINIFile

    Private mdicValues As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Public Sub New(ByVal FileName As String)
        Dim strSection As String = ""
        For Each strLine As String In IO.File.ReadAllLines(FileName)
            strLine = strLine.Trim
            If strLine.StartsWith("[") AndAlso strLine.EndsWith("]") Then
                strSection = strLine.Substring(1, strLine.Length - 2).Trim
            ElseIf strLine.Contains("=") AndAlso Not strLine.StartsWith(";") Then
                Dim intPos As Integer = strLine.IndexOf("=")
                Dim strKey As String = strSection & "]" & strLine.Substring(0, intPos).Trim
                If Not mdicValues.ContainsKey(strKey) Then mdicValues.Add(strKey, strLine.Substring(intPos + 1).Trim)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The value of Key in Section, or DefaultValue when either is missing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Key As String, ByVal Section As String, Optional ByVal DefaultValue As String = "") As String
        Get
            Return ReadValue(Key, Section, DefaultValue)
        End Get
    End Property

    Public Function ReadValue(ByVal Key As String, ByVal Section As String, Optional ByVal DefaultValue As String = "") As String
        Dim strValue As String = Nothing
        If mdicValues.TryGetValue(Section & "]" & Key, strValue) Then Return strValue
        Return DefaultValue
    End Function

End Class
