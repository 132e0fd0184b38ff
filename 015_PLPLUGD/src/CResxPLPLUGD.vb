' Looks up user-facing messages by code, with English fallbacks. A caller first supplies a
' resource collection. Each message property then calls GetValue with its code and fallback text.
' GetValue fills %n placeholders and turns \n\l markers into line breaks.
Imports ADOR
Partial Friend Class CResxPLPLUGD

    Private mclnRes As Collection

    Public WriteOnly Property ResourcesCollection() As Collection
        Set(ByVal Value As Collection)
            mclnRes = Value
        End Set
    End Property


#Region "DO NOT CHANGE MANUALLY!!!!"
#Region "StartBlock 1"
    ''' <summary>
    ''' %1 is filled from the StringArgs a caller passes to GetValue.
    ''' </summary>
    Public ReadOnly Property NO_ROLE_MEMBERSHIP() As String
        Get
            Return GetValue("MESSAGE:NO_ROLE_MEMBERSHIP", _
                            "The Login you have specified has not been assigned to a Role. Please contact your %1 Administrator.")
        End Get
    End Property

    Public ReadOnly Property NO_ROLE_MEMBERSHIP_SIMPLY_ACCOUNTING() As String
        Get
            Return GetValue("MESSAGE:NO_ROLE_MEMBERSHIP_SIMPLY_ACCOUNTING", _
                            "You do not have the rights to access %1.  Please contact your system administrator to set up your rights and permissions." & vbCrLf & vbCrLf & "Please note user rights and permissions for %1 need to be set up in %1, and not in Simply Accounting.")
        End Get
    End Property

#End Region
#End Region


    ''' <summary>
    ''' A collection that is Nothing counts as not containing the key, so GetValue falls back to the
    ''' English text.
    ''' </summary>
    Private Function IsInObjectCollection(ByRef Data As Collection, ByVal Value As Object) As Boolean
        If Data Is Nothing Then
            Return False
        Else

            Return Data.Contains(Value)

        End If
    End Function

    ''' <summary>
    ''' A single non-array argument is wrapped into a one-element array. Element 0 replaces %1.
    ''' </summary>
    Public Function GetValue(ByVal Code As String, ByVal EngString As String, Optional ByVal StringArgs As Object = Nothing) As String

        Dim n As Integer

        If IsInObjectCollection(mclnRes, Code) Then
            GetValue = mclnRes(Code)
        Else
            GetValue = EngString
        End If

        If Not IsNothing(StringArgs) Then
            If Not IsArray(StringArgs) Then
                StringArgs = New Object() {StringArgs}
            End If

            ' Replacement runs from the highest index down, so %10 is replaced before %1.
            ' Otherwise %1 would also match the first two characters of %10.
            For n = UBound(StringArgs) To LBound(StringArgs) Step -1
                GetValue = Replace$(GetValue, "%" & n + 1, StringArgs(n))
            Next n
        End If

        ' The variants with spaces are replaced first, so surrounding spaces are absorbed: "A \n\l
        ' B" becomes "A", a line break, then "B".
        GetValue = Replace$(GetValue, " \n\l ", vbCrLf)
        GetValue = Replace$(GetValue, " \n\l", vbCrLf)
        GetValue = Replace$(GetValue, "\n\l ", vbCrLf)
        GetValue = Replace$(GetValue, "\n\l", vbCrLf)

    End Function
End Class
