Imports System.Data.Common

Public Interface IBrowsable
    'Enables looping through data.
    Function SSeek(ID As Long) As Boolean
    Sub Refresh()

    ReadOnly Property Children As IBrowsable
    ReadOnly Property EOF As Boolean

    Property Parent As IBrowsable

    ReadOnly Property Name As String
    ReadOnly Property ID As Integer

    ReadOnly Property raw_data As System.Data.DataRowView
    ''' <summary>
    ''' Callers check NoData before looping until EOF. raw_data holds the current record.
    ''' </summary>
    ReadOnly Property NoData As Boolean

    'Takes us to the first record
    Sub MoveFirst()
    'Takes us to the last record
    Sub MoveLast()

    Sub MoveNext()
    Sub MovePrevious()


    ''' <summary>
    ''' Returns the implementing object untyped, so class-specific members such as GetSQL bind late.
    ''' </summary>
    Function CastMe() As Object


End Interface
