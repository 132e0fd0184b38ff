''' <summary>
''' What the workbook's own defined names tell about a BI workbook: the metadata folder
''' (ENG_BI_REPOS_PATH) and the integration SDK folder (ENG_BI_CORE_LOCATION).
''' </summary>
Friend Class BIWorkbookInfo
    Private mobjWB As Object

    Public Sub New(ByVal workbook As Object)
        mobjWB = workbook
    End Sub

    ''' <summary>
    ''' A BI workbook carries the metadata folder name.
    ''' </summary>
    Public Function IsBIWorkbook() As Boolean
        Return mobjWB IsNot Nothing AndAlso ExcelUtilities.DoesNameExistInWorkbook("ENG_BI_REPOS_PATH", mobjWB)
    End Function

    Public ReadOnly Property MetaDataPath() As String
        Get
            Return GetNameText("ENG_BI_REPOS_PATH")
        End Get
    End Property

    Public ReadOnly Property SDKIntegrationPath() As String
        Get
            Return GetNameText("ENG_BI_CORE_LOCATION")
        End Get
    End Property

    ' The name's value has the form ="text"; a missing name gives "".
    Private Function GetNameText(ByVal name As String) As String
        If mobjWB Is Nothing OrElse Not ExcelUtilities.DoesNameExistInWorkbook(name, mobjWB) Then Return ""
        Return ExcelUtilities.NamedRangeToString(mobjWB.Names.Item(name).Value)
    End Function
End Class
