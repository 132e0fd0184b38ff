' Pairs an Excel cell with a list of parameter strings and an integer offset. All three are set
' only through the constructors, because every setter is private.
Imports Microsoft.Office.Interop.Excel

Public Class DynamicRangeReferencedFormula

    Private _cell As Range
    Private _parameters As IList(Of String)
    Private _offset As Integer

    Public Property Cell As Range
        Get
            Return _cell
        End Get
        Private Set(value As Range)
            _cell = value
        End Set
    End Property

    Public Property Parameters As IList(Of String)
        Get
            Return _parameters
        End Get
        Private Set(value As IList(Of String))
            _parameters = value
        End Set
    End Property

    Public Property Offset As Integer
        Get
            Return _offset
        End Get
        Private Set(value As Integer)
            _offset = value
        End Set
    End Property

    ''' <summary>
    ''' Same as the three-argument constructor with an offset of zero. The caller's list reference
    ''' is stored as is.
    ''' </summary>
    Public Sub New(_cell As Range, _parameters As IList(Of String))
        Me.Cell = _cell
        Me.Parameters = _parameters
        Me.Offset = 0
    End Sub

    Public Sub New(_cell As Range, _parameters As IList(Of String), _offset As Integer)
        Me.Cell = _cell
        Me.Parameters = _parameters
        Me.Offset = _offset
    End Sub

End Class
