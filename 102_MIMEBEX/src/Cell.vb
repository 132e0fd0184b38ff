''' <summary>
''' Represents one cell by row and column number and leaves storage to whoever handles its events. A
''' read raises ValueGet so the handler can load the value through SetReadValue before it is
''' returned. A write stores the value locally, then raises ValueSet.
''' </summary>
Public Class Cell
    Friend Event ValueSet(rowNr As Long, colNr As Long, value As Object)
    Friend Event ValueGet(rowNr As Long, colNr As Long)
    Private mlngRowNr As Long
    Private mlngColNr As Long
    Private mobjVal As Object
    Public ReadOnly Property RowNumber() As Long
        Get
            Return mlngRowNr
        End Get
    End Property

    Public ReadOnly Property ColumnNumber() As Long
        Get
            Return mlngColNr
        End Get
    End Property

    Friend Sub New(rowNr As Long, colNr As Long)
        mlngRowNr = rowNr
        mlngColNr = colNr
    End Sub

    Friend Sub SetReadValue(val As Object)
        mobjVal = val
    End Sub

    Public Property Value() As Object
        Get
            RaiseEvent ValueGet(mlngRowNr, mlngColNr)
            Return mobjVal
        End Get
        Set(value As Object)
            mobjVal = value
            RaiseEvent ValueSet(mlngRowNr, mlngColNr, mobjVal)
        End Set
    End Property
End Class
