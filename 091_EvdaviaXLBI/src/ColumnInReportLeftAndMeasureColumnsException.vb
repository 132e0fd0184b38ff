''' <summary>
''' Exception for a column used in both Text Columns and Columns, naming it in square brackets.
''' </summary>
Public Class ColumnInReportLeftAndMeasureColumnsException
    Inherits System.Exception

    Public Sub New(columnName As String)
        MyBase.New(LangResource.GetResValue("DALBENO_EXCEPTIONS_COLUMNINLEFTANDMEASURECOLUMNSEXCEPTION", $"Column [{columnName}] is not allowed in both Text Columns and Columns"))
    End Sub

End Class
