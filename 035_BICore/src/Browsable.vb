Option Strict Off
Option Explicit On

''' <summary>
''' Every member body is empty. Getters return their type's default: False for BOF, EOF and NoData,
''' 0 for ID and Level, Nothing for the object and string members.
''' </summary>
Public Class Browsable
    Implements PLLIB.IBrowsable

#Region " IBrowsable "
    Public ReadOnly Property BOF() As Boolean Implements PLLIB.IBrowsable.BOF
        Get


        End Get
    End Property

    'Children is used to indicate the children for an instance of
    'this class or the items which are owned or are subcategories of
    'this item.   Ex, a Store has many registers and an employee may
    'have many time sheets
    Public ReadOnly Property Children() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Children
        Get


        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing for any Name.
    ''' </summary>
    Public ReadOnly Property DerivedField(ByVal Name As String) As Object Implements PLLIB.IBrowsable.Item
        Get


        End Get
    End Property

    Public ReadOnly Property EOF() As Boolean Implements PLLIB.IBrowsable.EOF
        Get


        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements PLLIB.IBrowsable.ID
        Get


        End Get
    End Property

    'Level is used to track how deep within the hierarcy a given instance
    'may be.   Components in the hierarchy at the top are at level 1 and
    'these components at this level are likely to be created only by the
    'top level of the owned objects.

    Public Property Level() As Integer Implements PLLIB.IBrowsable.Level
        Get


        End Get

        Set(ByVal Value As Integer)


        End Set
    End Property

    Public ReadOnly Property Name() As String Implements PLLIB.IBrowsable.Name
        Get


        End Get
    End Property

    Public ReadOnly Property NoData() As Boolean Implements PLLIB.IBrowsable.NoData
        Get


        End Get
    End Property

    ''' <summary>
    ''' The setter discards the value, so Parent stays Nothing.
    ''' </summary>
    Public Property Parent() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Parent
        Get


        End Get

        Set(ByVal Value As PLLIB.IBrowsable)


        End Set
    End Property

    Public ReadOnly Property RawData() As ADOR.Recordset Implements PLLIB.IBrowsable.RawData
        Get


        End Get
    End Property

    Public ReadOnly Property TypeKEY() As String Implements PLLIB.IBrowsable.TypeKEY
        Get


        End Get
    End Property

    Public ReadOnly Property TypeName() As String Implements PLLIB.IBrowsable.TypeName
        Get


        End Get
    End Property

    ''' <summary>
    ''' The Move methods and Refresh do nothing, so BOF and EOF never change.
    ''' </summary>
    Public Sub MoveFirst() Implements PLLIB.IBrowsable.MoveFirst


    End Sub

    Public Sub MoveLast() Implements PLLIB.IBrowsable.MoveLast


    End Sub

    Public Sub MoveNext() Implements PLLIB.IBrowsable.MoveNext


    End Sub

    Public Sub MovePrevious() Implements PLLIB.IBrowsable.MovePrevious


    End Sub

    Public Sub Refresh() Implements PLLIB.IBrowsable.Refresh


    End Sub

    ''' <summary>
    ''' Always returns False, whatever the ID.
    ''' </summary>
    Public Function SSeek(ByVal ID As Integer) As Boolean Implements PLLIB.IBrowsable.SSeek


    End Function


#End Region


End Class
