' Defines an abstract exception base and one concrete exception that carries the dimension and
' measure tables for which no worksheet holds data. The Message property rebuilds its text from
' string resources on every read. It writes one heading line, then one detail line per table
' giving the table's name, its data source name and its comma-joined data source column names.
' Dimension tables, taken from the pair's Key, come before measure tables, taken from its Value.
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Configuration

''' <summary>
''' The constructor is protected, so only derived classes can create instances, and it hands no
''' message text to Exception.
''' </summary>
Public MustInherit Class FunctionsExceptionBase
    Inherits Exception

    Protected Sub New()
    End Sub

End Class


Public Class MissingDataModelTablesWorksheetsException
    Inherits FunctionsExceptionBase

    Public Sub New(ByVal dataModelTablesWithNoSheetConatainingTheirData As KeyValuePair(Of List(Of ConfigDimensionTable), List(Of ConfigMeasureTable)))
        MyBase.New()
        mlstDataModelTablesWithNoSheetConatainingTheirData = dataModelTablesWithNoSheetConatainingTheirData
    End Sub

    ''' <summary>
    ''' Key holds dimension tables and Value holds measure tables. Message iterates both lists, so
    ''' neither may be Nothing when the message is read.
    ''' </summary>
    Dim mlstDataModelTablesWithNoSheetConatainingTheirData As KeyValuePair(Of List(Of ConfigDimensionTable), List(Of ConfigMeasureTable))

    Public ReadOnly Property DataModelTablesWithNoSheetConatainingTheirData As KeyValuePair(Of List(Of ConfigDimensionTable), List(Of ConfigMeasureTable))
        Get
            Return mlstDataModelTablesWithNoSheetConatainingTheirData
        End Get
    End Property

    Public Overrides ReadOnly Property Message As String
        Get
            Dim messageText As String = ""

            messageText = StringResourceTable.GetStringByResourceID("ERR_DATA_MISSING_SHEETDATA_FOR_DATAOBJECT_HEADING") & vbCrLf


            For Each dimension In mlstDataModelTablesWithNoSheetConatainingTheirData.Key
                Dim allColumnNames As New List(Of String)

                For Each dimCol As ConfigDimensionColumn In dimension.DimensionColumns
                    allColumnNames.Add(dimCol.DataSourceColumn)
                Next

                messageText += StringResourceTable.GetStringByResourceID("ERR_DATA_MISSING_SHEETDATA_FOR_DATAOBJECT_DETAIL", dimension.Name, dimension.DataSourceName, String.Join(",", allColumnNames.ToArray())) & vbCrLf
            Next

            For Each measure In mlstDataModelTablesWithNoSheetConatainingTheirData.Value

                Dim allColNames As New List(Of String)

                For Each dimCol As ConfigDimensionColumn In measure.DimensionColumns
                    If Not IsNothing(dimCol.DataSourceColumn) Then
                        allColNames.Add(dimCol.DataSourceColumn)
                    End If
                Next

                ' A measure column contributes its own data source column when it has one.
                ' Otherwise, if it names a crosstab, it contributes every non-empty column of each
                ' crosstab whose name matches regardless of case. A column with neither
                ' contributes nothing.
                For Each measureColumn As ConfigMeasureColumn In measure.MeasureColumns
                    If Not IsNothing(measureColumn.DataSourceColumn) Then
                        allColNames.Add(measureColumn.DataSourceColumn)

                    ElseIf Not IsNothing(measureColumn.CrossTabName) Then

                        For Each crosstab In measure.DataSourceCrossTabs
                            If Not String.IsNullOrEmpty(crosstab.Name) AndAlso Not String.IsNullOrEmpty(measureColumn.CrossTabName) AndAlso _
                                crosstab.Name.ToUpper().Equals(measureColumn.CrossTabName.ToUpper()) Then
                                For Each crossTabColumn In crosstab.Columns
                                    If Not String.IsNullOrEmpty(crossTabColumn.DataSourceColumn) Then
                                        allColNames.Add(crossTabColumn.DataSourceColumn)
                                    End If
                                Next
                            End If
                        Next

                    End If
                Next

                messageText += StringResourceTable.GetStringByResourceID("ERR_DATA_MISSING_SHEETDATA_FOR_DATAOBJECT_DETAIL", measure.Name, measure.DataSourceName, String.Join(",", allColNames.ToArray())) & vbCrLf
            Next

            Return messageText
        End Get
    End Property

End Class
