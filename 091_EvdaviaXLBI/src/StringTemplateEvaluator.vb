' Fills a template by replacing each {Name} placeholder with the value of the report variable of
' that name, evaluated by VariableEvaluator against the given workbook and sheet. Matching ignores
' case, and a variable is evaluated only when its placeholder appears.
Imports Evdavia.XLBI.Definitions
Imports System.Xml.Serialization
Imports System.Collections.Generic
Imports VB = Microsoft.VisualBasic
Imports ValmeVex.ExcelFunctions
Imports Evdavia.XLBI.Utilities
Imports Evdavia.XLBI.ReportServer.GlobalVariables
Imports Evdavia.XLBI.ReportServer
Imports ValmeVex.Common.Security
Imports Evdavia.XLBI.RDAtoRDBridge


Public Class StringTemplateEvaluator

    Public Shared Function EvaluateStringTemplate(ByVal workbook As Object, ByVal sourceSheetName As String, ByVal stringTemplate As String, ByVal variableList As List(Of ReportVariable)) As String

        Dim evaluatedString As String = stringTemplate

        For Each tmpVariable As ReportVariable In variableList
            ' Variables are applied in list order to the text built so far, so a value that
            ' contains a later variable's placeholder is expanded too.
            If InStr(evaluatedString, "{" & tmpVariable.Name & "}", CompareMethod.Text) > 0 Then
                Dim tmpEvaluatedValue As String = VariableEvaluator.Evaluate(workbook, sourceSheetName, tmpVariable, variableList)
                evaluatedString = Replace(evaluatedString, "{" & tmpVariable.Name & "}", tmpEvaluatedValue, 1, -1, CompareMethod.Text)
            End If
        Next

        Return evaluatedString

    End Function

End Class
