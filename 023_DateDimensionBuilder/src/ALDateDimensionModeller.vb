''' <summary>
''' The entry class of the date-dimension tool (COM name DateDimensionBuilder.ALDateDimensionModeller):
''' the caller sets the table name and the Pervasive mode, then Show opens the builder on a
''' connection string and returns when it is closed.
''' </summary>
Public Class ALDateDimensionModeller

    Public Property DateDimTableName As String
    Public Property PervasiveMode As Boolean

    Public ReadOnly Property Version As String
        Get
            Return GetType(ALDateDimensionModeller).Assembly.GetName().Version.ToString
        End Get
    End Property

    Public Sub Show(ByVal ConnectionString As String)
        Dim frm As New frmDateDimBuilder(DateDimTableName, Not PervasiveMode)
        frm.ConnectionString = ConnectionString
        frm.ShowDialog()
    End Sub

End Class
