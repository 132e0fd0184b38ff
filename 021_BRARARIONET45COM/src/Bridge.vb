''' <summary>
''' The .NET 4.5 bridge: hands out the SQL planner with its REST methods and exports REST report
''' definitions. Assemblies are loaded through the .NET 4 bridge's GetObject.
''' </summary>
<System.Runtime.InteropServices.ProgId("SI.NET45.COM.Bridge")>
Public Class Bridge

    Public Function GetObject(ByVal Assembly As String, ByVal ClassID As String, Optional ByVal argstopass As Object() = Nothing) As Object
        Return CreateObject("SI.NET4.COM.Bridge").GetObject(Assembly, ClassID, argstopass)
    End Function

    Public Function SQLPlanner(ByVal Path As String) As Object
        Return New SQLPlannerBridge(Me, Path)
    End Function

    Public Sub ExportRestSQLReportDefinition(ByVal Path As String, ByVal Definition As Object)
        Try
            Dim objExec As Object = GetObject(Path & "ALUNISQLREST.dll", "Evdavia.UNISQLREST.SQL_Execution.RESTSQLExecuter", Nothing)
            objExec.ExportReportDefinition(Definition)
        Catch ex As Exception
            Dim uex As Exception = New Exception
            If ex.InnerException IsNot Nothing Then uex = ex.InnerException Else uex = ex
            Throw uex
        End Try
    End Sub

End Class
