' XML-serializable board of named column switches, with a flag for hiding switched-off columns;
' the switches are kept in a plain array that AddSwitch and DeleteSwitch replace.
Imports System.Xml.Serialization

Public Class ColumnSwitchBoard

    Private mstrName As String
    <XmlAttribute("name")>
    Public Property Name() As String
        Get
            Return mstrName
        End Get
        Set(ByVal value As String)
            mstrName = value
        End Set
    End Property

    Private mblnHideSwitchedOff As Boolean
    <XmlAttribute("hideswitchedoffcolumns")>
    Public Property HideSwitchedOffColumns() As Boolean
        Get
            Return mblnHideSwitchedOff
        End Get
        Set(value As Boolean)
            mblnHideSwitchedOff = value
        End Set
    End Property

    Private marrSwitches() As ColumnsSwitch
    <XmlArray("switches")>
    <XmlArrayItem("switch")>
    Public Property Switches() As ColumnsSwitch()
        Get
            Return marrSwitches
        End Get
        Set(ByVal value As ColumnsSwitch())
            marrSwitches = value
        End Set
    End Property

    ''' <summary>
    ''' Grows the array by one slot on each call and copies the old contents: Nothing becomes one
    ''' slot, three slots become four, and the new switch goes last.
    ''' </summary>
    Public Sub AddSwitch(switch As ColumnsSwitch)
        If marrSwitches Is Nothing Then
            ReDim marrSwitches(0)
        Else
            ReDim Preserve marrSwitches(UBound(marrSwitches) + 1)
        End If
        marrSwitches(UBound(marrSwitches)) = switch
    End Sub

    Public Sub DeleteSwitch(switch As ColumnsSwitch)
        Dim lstItemsToRemove = New List(Of ColumnsSwitch)
        lstItemsToRemove.Add(switch)

        ' Except matches by reference, because ColumnsSwitch does not override Equals, and it
        ' returns distinct items, so duplicate remaining switches also collapse to one.
        marrSwitches = marrSwitches.Except(lstItemsToRemove).ToArray()

    End Sub

End Class
