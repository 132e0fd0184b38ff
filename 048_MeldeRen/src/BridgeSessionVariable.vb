''' <summary>
''' Holds one session variable parsed from a workbook command line: a name, its string value, and
''' whether it is public. All three are set once in the constructor and exposed only through
''' read-only properties. The reader passes names already wrapped in @ signs, with their _public or
''' _private markers removed.
''' </summary>
Friend Class BridgeSessionVariable

#Region " Class Level Variable Declarations "

    REM '=========================================================================
    REM '
    REM ' 437 10/10/07 FB18265 - New Class copy over the material from ALIntegrationWorkbookBridgeSessionVariableReader to ensure we use same processing
    REM '
    REM '=========================================================================
    Dim mstrName As String
    Dim mstrValue As String
    Dim mblnIsPublic As Boolean

#End Region


#Region " Properties "
    ReadOnly Property Name() As String
        Get
            Return mstrName
        End Get
    End Property
    ReadOnly Property Value() As String
        Get
            Return mstrValue
        End Get
    End Property
    ReadOnly Property IsPublic() As Boolean
        Get
            Return mblnIsPublic
        End Get
    End Property
#End Region
    Public Sub New(ByVal name As String, ByVal value As String, ByVal isPublic As Boolean)
        MyBase.New()
        mstrName = name
        mstrValue = value
        mblnIsPublic = isPublic
    End Sub
End Class
