' Pairs a lookup result set with the row indexes matching a parameter's earlier selection, as
' returned by ParameterLookup.GetLookupData.
Imports ValmeVex.Data.MemoryDB

Public Class ParameterLookupData

    Private mrsLookupData As IResultSet
    Private mlstPreviouslySelectedRows As List(Of Integer)

    ''' <summary>
    ''' The index array is copied into a new list; Nothing gives an empty list.
    ''' </summary>
    Friend Sub New(rs As IResultSet, previouslySelectedRows() As Integer)
        mrsLookupData = rs
        mlstPreviouslySelectedRows = New List(Of Integer)
        If previouslySelectedRows IsNot Nothing Then
            For Each previouslySelectedRow In previouslySelectedRows
                mlstPreviouslySelectedRows.Add(previouslySelectedRow)
            Next
        End If
    End Sub

    Public ReadOnly Property ResultSet As IResultSet
        Get
            Return mrsLookupData
        End Get
    End Property

    Public ReadOnly Property PreviouslySelectedRows As List(Of Integer)
        Get
            Return mlstPreviouslySelectedRows
        End Get
    End Property

End Class
