''' <summary>
''' Holds the ID and Name taken from an SDK item, together with the item itself in BaseObject.
''' BaseObject is Friend, so only code in this assembly, such as Folder, can reach the underlying
''' object.
''' </summary>
Public Class EvdaviaObject

    Private mlngID As Integer
    Private mstrName As String
    Private mobjBaseObject As Object

    Public Property id() As Integer
        Get

            id = mlngID

        End Get
        Set(plngID As Integer)

            mlngID = plngID

        End Set
    End Property

    Public Property Name() As String
        Get

            Name = mstrName

        End Get
        Set(pstrName As String)

            mstrName = pstrName

        End Set
    End Property

    Friend Property BaseObject() As Object
        Get

            BaseObject = mobjBaseObject

        End Get
        Set(pobjBaseObject As Object)

            mobjBaseObject = pobjBaseObject

        End Set
    End Property

End Class
