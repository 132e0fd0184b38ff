' Loads the master parameter configuration through the IPC client and builds one Parameter per
' configured parameter, each with this set as its owner. Saved report values can then be copied in
' by name. Lookups call back into the set to replace @@PARAMETERVALUE tokens with current values.
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Configuration
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Configuration.Serializable
Imports ValmeVex.ExcelFunctions.RDAtoRDBridge

Public Class ParameterSet

    Private _rdaconfig As RDAConfiguration
    Private _params As Parameter()
    ''' <summary>
    ''' This must be set before Initialise runs. New(excelApp) sets it first, while New() leaves it
    ''' Nothing and so uses a client with no process ID (-1).
    ''' </summary>
    Public _excelApp As Object

    Public Sub New()
        Initialise()
    End Sub

    Private Sub Initialise()
        Dim xIPC As RDAIPCClient
        Dim xExcelProcessID As Integer = -1
        If _excelApp Is Nothing Then
            xIPC = New RDAIPCClient
        Else
            xExcelProcessID = modExcelUtilities.GetExcelProcessID(_excelApp)
            xIPC = New RDAIPCClient(xExcelProcessID)
        End If
        Dim xconfigText As String
        xconfigText = xIPC.GetRDAConfigText()
        ' A failed configuration fetch is rethrown before parsing, so no parameters are built.
        If Not xIPC.Error Is Nothing Then
            Throw xIPC.Error
        End If

        Dim xParameters As New List(Of Parameter)
        _rdaconfig = RDAConfiguration.LoadFromString(xconfigText)

        For Each moConfigParameter In _rdaconfig.MasterParameters.Parameters
            xParameters.Add(New Parameter(Me, _rdaconfig.MasterParameters, moConfigParameter.Name, moConfigParameter.DisplayName, New ParameterLookupDefinition(moConfigParameter.LookupDefinition), moConfigParameter.Mandatory, xExcelProcessID, moConfigParameter.IsCompany, moConfigParameter.LayoutGeneratorInstructions))
        Next

        _params = xParameters.ToArray()
    End Sub

    Public Sub New(excelApp As Object)
        _excelApp = excelApp
        Initialise()
    End Sub

    Public ReadOnly Property Parameters As Parameter()
        Get
            Return _params
        End Get
    End Property

    ''' <summary>
    ''' Names match case-insensitively, and parameters with no match keep their values. If a report
    ''' has two parameters with the same name, the later one wins because each load clears first.
    ''' </summary>
    Public Sub LoadParameterValuesFromParametersInReportDefinition(reportDef As ReportDefinition)
        If reportDef Is Nothing Then
            Exit Sub
        End If
        If reportDef.Parameters Is Nothing Then
            Exit Sub
        End If
        If Parameters Is Nothing Then
            Exit Sub
        End If
        For Each moParam In Parameters
            If String.IsNullOrEmpty(moParam.Name) Then
                Continue For
            End If
            For Each repParam In reportDef.Parameters
                If String.IsNullOrEmpty(repParam.Name) Then
                    Continue For
                End If
                If moParam.Name.ToUpper = repParam.Name.ToUpper Then
                    moParam.LoadValuesFromReportParameter(repParam)
                End If
            Next
        Next
    End Sub

    Friend Function ReplaceParameterVariablesWithValues(text As String) As String
        Dim xModifiedText As String = text
        For Each xParameter In Parameters
            xModifiedText = xModifiedText.Replace("@@PARAMETERVALUE:" & xParameter.Name & "@@", If(xParameter.Values.Count = 0, "", System.Security.SecurityElement.Escape(CStr(xParameter.Values(0)))))
        Next
        Return xModifiedText
    End Function

End Class
