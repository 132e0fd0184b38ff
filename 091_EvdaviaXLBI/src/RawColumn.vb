''' <summary>
''' Records a worksheet name and a named range; Name returns the same text as NamedRange.
''' </summary>
Public Class RawColumn

    Private mstrSheetName As String
    Private mstrNamedRange As String

    Friend Sub New(sheet As String, rangeName As String)
        mstrNamedRange = rangeName
        mstrSheetName = sheet
    End Sub

    Public ReadOnly Property SheetName As String
        Get
            Return mstrSheetName
        End Get
    End Property

    Public ReadOnly Property NamedRange As String
        Get
            Return mstrNamedRange
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Return mstrNamedRange
        End Get
    End Property

End Class
