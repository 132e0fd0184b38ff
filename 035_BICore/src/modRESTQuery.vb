''' <summary>
''' Holds the connection type name constant shared by REST query code.
''' </summary>
Friend Module modRESTQuery
    Public Const REST_API_CON_TYP_NAME As String = "Sage REST SQL Engine"
End Module
