' Late-bound workbook helpers: one finds a custom XML part by its root element's ID attribute, and
' one maps database nulls to a fallback value.
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Configuration
Imports System.Xml.Serialization

Public Module modXLBI

    Public gBIWorkbook As Object
    Public gDataSheet As Object
    Public gStorageSheet As Object

    ''' <summary>
    ''' Scans the workbook's custom XML parts from index 1 and returns the first whose root element
    ''' has an attribute named ID with text equal to id, both compared case-insensitively. Returns
    ''' Nothing if none match.
    ''' </summary>
    Public Function GetCustomXMLPartForSerialisedXLBIObject(workbook As Object, id As String) As Object
        Dim xPart As Object = Nothing
        Dim oStorageNode As Object = Nothing
        Dim i As Object
        Dim x As Object
        For i = 1 To workbook.CustomXMLParts.Count
            xPart = workbook.CustomXMLParts(i)
            If xPart.DocumentElement.Attributes.Count > 0 Then
                For x = 1 To xPart.DocumentElement.Attributes.Count
                    If xPart.DocumentElement.Attributes(x).BaseName.ToString.ToUpper = "ID" Then
                        If xPart.DocumentElement.Attributes(x).Text.ToString.ToUpper = id.ToUpper Then
                            oStorageNode = xPart
                            Return oStorageNode
                        End If
                    End If
                Next
            End If
        Next
        Return oStorageNode
    End Function

    ''' <summary>
    ''' Only DBNull is replaced; Nothing and all other values pass through unchanged.
    ''' </summary>
    Public Function MapNull(Value As Object, MapTo As Object) As Object
        If IsDBNull(Value) Then
            MapNull = MapTo
        Else
            MapNull = Value
        End If
    End Function


End Module
