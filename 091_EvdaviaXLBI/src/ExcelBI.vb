''' <summary>
''' Holds a late-bound workbook and a data sheet name; each read of GetColumnSetManager builds a new
''' ColumnSetManager_OLD over them, which rereads its columns from Storage instead of sharing state.
''' </summary>
Public Class ExcelBI

    Private mlstColumnSet As List(Of ColumnBase)
    Private mobjWB As Object
    Private mstrDataSheetName As String


    Public Sub New(theBook As Object, dataSheet As String)
        mobjWB = theBook
        mstrDataSheetName = dataSheet

    End Sub

    Public ReadOnly Property ColumnSet As List(Of ColumnBase)
        Get
            Return mlstColumnSet
        End Get
    End Property

    Public ReadOnly Property GetColumnSetManager() As ColumnSetManager_OLD
        Get
            Return New ColumnSetManager_OLD(mobjWB, mstrDataSheetName)
        End Get
    End Property

End Class
