' Defines a grid column that starts with an AccSetDetailCell as its cell template and refuses any
' other cell type as a template.
Imports System.Windows.Forms

Friend Class AccSetDetailColumn
    Inherits DataGridViewColumn

    Public Sub New()
        MyBase.New(New AccSetDetailCell())
        ' NO-OP
    End Sub

    Public Overrides Property CellTemplate() As DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As DataGridViewCell)
            ' Nothing is allowed through, and so are subclasses of AccSetDetailCell.
            If value IsNot Nothing AndAlso Not GetType(AccSetDetailCell).IsAssignableFrom(value.GetType()) Then
                Throw New InvalidCastException("Must be a AccSetDetailCell")
            End If
            MyBase.CellTemplate = value
        End Set
    End Property
End Class
