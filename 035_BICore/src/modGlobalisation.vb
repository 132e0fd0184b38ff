Option Strict Off
Option Explicit On

''' <summary>
''' Localised text: labels of the admin module's catalogue (GLL), and resources of the string
''' resource factory by object type and key (GRR, TranslateCaption).
''' </summary>
Friend Module modGlobalisation

    ''' <summary>
    ''' The admin module's label for Key, with %1, %2, ... filled from Substitutions.
    ''' </summary>
    Public Function GLL(ByVal Key As String, Optional ByVal Substitutions As Object = Nothing) As String
        Return GLOB.AXLentAdmin.GetLabel(Key, Substitutions)
    End Function

    Public Function GLL(ByVal Key As String, ByVal Substitution1 As Object, ByVal Substitution2 As Object, ByVal ParamArray MoreSubstitutions() As Object) As String
        Return GLOB.AXLentAdmin.GetLabel(Key, Substitution1, Substitution2, MoreSubstitutions)
    End Function

    ''' <summary>
    ''' The resource ObjectTypeID:ID of the current language, or MissingDefault when the language
    ''' has none; %1, %2, ... are then filled from Substitutions (one value or an array).
    ''' </summary>
    Public Function GRR(ByVal ObjectTypeID As String, ByVal ID As String, ByVal MissingDefault As String, Optional ByVal Substitutions As Object = Nothing) As String
        Dim strText As String = GResourceManager(ObjectTypeID, ID, MissingDefault)
        If Not IsNothing(Substitutions) Then
            If Not IsArray(Substitutions) Then Substitutions = New Object() {Substitutions}
            ' Higher numbers are filled first so %1 does not match inside %10.
            For lngSub As Integer = UBound(Substitutions) - LBound(Substitutions) + 1 To 1 Step -1
                strText = Replace(strText, "%" & lngSub, MapNull(Substitutions(LBound(Substitutions) + lngSub - 1), ""))
            Next
        End If
        Return strText
    End Function

    ''' <summary>
    ''' A caption as the current language has it under the object type; the caption itself when
    ''' the language has no entry.
    ''' </summary>
    Public Function TranslateCaption(ByVal Caption As String, ByVal ObjectTypeID As String) As String
        Return GResourceManager(ObjectTypeID, Caption, Caption)
    End Function

End Module
