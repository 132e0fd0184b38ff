''' <summary>
''' Provides localized message text. GetValue looks up a code in a caller-supplied Collection of
''' key/value items, falls back to the given English text when nothing is found, and then fills the
''' %1, %2 and later placeholders from the arguments. The two properties are fixed messages built
''' through GetValue.
''' </summary>
Friend Class CResxGALVALIO
    Private mclnRes As Collection

    Public WriteOnly Property ResourcesCollection() As Collection
        Set(ByVal value As Collection)
            mclnRes = value
        End Set
    End Property

    ''' <summary>
    ''' Items are read late-bound through Key and Value, and the first matching key wins. Under
    ''' Resume Next, any failure, such as no collection having been set, yields "" and so the
    ''' English fallback is used.
    ''' </summary>
    Private Function GetItemFromCollection(ByRef Data As Collection, ByVal Value As Object) As String
        Dim objItem
        Dim strItem As String
        strItem = ""
        On Error Resume Next
        If Data IsNot System.DBNull.Value Then
            For Each objItem In Data
                If objItem.Key = Value Then
                    strItem = objItem.Value
                    Exit For
                End If
            Next objItem
        End If

        GetItemFromCollection = strItem
        Err.Clear()
    End Function

    Public ReadOnly Property NO_ROLE_MEMBERSHIP() As String
        Get
            Return GetValue("MESSAGE:NO_ROLE_MEMBERSHIP", "The Login you have specified has not been assigned to a Role. Please contact your %1 Administrator.")
        End Get
    End Property

    Public ReadOnly Property NO_ROLE_MEMBERSHIP_SIMPLY_ACCOUNTING() As String
        Get
            Return GetValue("MESSAGE:NO_ROLE_MEMBERSHIP_SIMPLY_ACCOUNTING", "You do not have the rights to access %1.  Please contact your system administrator to set up your rights and permissions." & vbCrLf & vbCrLf & "Please note user rights and permissions for %1 need to be set up in %1, and not in Simply Accounting.")
        End Get
    End Property

    Public Function GetValue(ByVal Code As String, ByVal EngString As String, Optional ByVal StringArgs As Object = Nothing) As String
        Dim lngCounter As Integer
        Dim mstrTemp As String
        mstrTemp = GetItemFromCollection(mclnRes, Code)
        ' A translation that is present but empty also falls back to the English text.
        If mstrTemp = "" Then
            mstrTemp = EngString
        End If
        If Not IsNothing(StringArgs) Then
            If Not IsArray(StringArgs) Then
                ' A single argument is wrapped in a one-element array, so it fills %1.
                StringArgs = New Object() {StringArgs}
            End If
            For lngCounter = LBound(StringArgs) To UBound(StringArgs)
                ' The element at index i replaces every occurrence of "%(i+1)". For example, with
                ' the argument "App", each "%1" becomes "App".
                mstrTemp = Replace(mstrTemp, "%" & (lngCounter + 1), CStr(StringArgs(lngCounter)))
            Next
        End If
        Return mstrTemp
    End Function

End Class
