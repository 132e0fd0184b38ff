' Gets a help page URL from an Excel workbook. Execute reads a directory from a workbook-level
' defined name, passes it with the workbook to SDKInfo, and keeps that object's HelpFileUrl.
' HelpPageUrl returns Nothing until Execute has run.
Imports Interop_Excel = Microsoft.Office.Interop.Excel

Public Class BridgeInfoWrapper
    Private _excelApp As Interop_Excel.Workbook
    Private mstrHelpPageUrl As String

    Public Sub New(ByVal excelApp As Interop_Excel.Workbook)
        _excelApp = excelApp
    End Sub

    Public Function GetSDKPath() As String
        Dim retVal As String = _excelApp.Names.Item("ENG_BI_CORE_LOCATION").Value
        ' Drops the first two characters and the last one, so a stored value of ="abc" becomes
        ' abc.
        retVal = Mid(retVal, 3)
        retVal = Mid(retVal, 1, Len(retVal) - 1)
        Return retVal
    End Function

    Public Sub Execute()
        '27837.  Failing to find the SDK path.  Read the contents of the SIASSIST10.XLA 
        '        file to get the proper directory.
        Dim objSdkInfo As SDKInfo = Nothing
        objSdkInfo = New SDKInfo(GetSDKPath(), _excelApp)
        mstrHelpPageUrl = objSdkInfo.HelpFileUrl
        If objSdkInfo IsNot Nothing Then
            objSdkInfo = Nothing
        End If
    End Sub

    Public ReadOnly Property HelpPageUrl() As String
        Get
            Return mstrHelpPageUrl
        End Get
    End Property

End Class
