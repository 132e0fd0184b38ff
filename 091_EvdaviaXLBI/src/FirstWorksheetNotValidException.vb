''' <summary>
''' Exception with a fixed message saying the first worksheet, meant to hold the data for report
''' layout generation, was altered or moved.
''' </summary>
Public Class FirstWorksheetNotValidException
    Inherits System.Exception

    Public Sub New()
        MyBase.New("The first worksheet in this workbook does not support report layout generation." & vbCrLf & vbCrLf & "It is meant to contain the data required for report layout generation." & vbCrLf & vbCrLf & "Please ensure that the first worksheet wasn't altered or moved.")
    End Sub


End Class
