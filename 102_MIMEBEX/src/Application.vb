''' <summary>
''' Resolves a defined name in the active workbook to a Range. It finds the name, splits its
''' reference into sheet and address, and builds the Range on that sheet.
''' </summary>
Public Class Application
    Private mobjWB As Workbook
    Public Property ActiveWorkbook() As Workbook
        Get
            Return mobjWB
        End Get

        Set(value As Workbook)
            mobjWB = value
        End Set
    End Property
    Default Public ReadOnly Property Range(rangeName As String) As Range
        Get
            Dim oneName As Name = Nothing
            ' The scan runs backwards, so if names repeat, the lowest-indexed match wins.
            For nameNr As Integer = mobjWB.Names.Count To 1 Step -1
                If mobjWB.Names(nameNr).Name = rangeName Then
                    oneName = mobjWB.Names(nameNr)
                End If
            Next
            If oneName Is Nothing Then
                Throw New Exception("Invalid named range")
            End If
            ' For example, 'My Sheet'!$A$1 yields sheet My Sheet once quotes are stripped, and
            ' address $A$1.
            Dim sheetName As String = Split(oneName.Value, "!")(0)
            sheetName = Replace(sheetName, "'", "")
            Dim rangeSpec As String = Split(oneName.Value, "!")(1)
            Return New Range(mobjWB.Sheets(sheetName), rangeSpec)
        End Get

    End Property
End Class
