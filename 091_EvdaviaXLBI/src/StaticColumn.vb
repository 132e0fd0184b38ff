Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' A class that reperesents a report column defined in a Static Report.
''' </summary>
''' <remarks></remarks>
<XmlRoot("column")>
Public Class StaticColumn
    Inherits ColumnBase

    ''' <summary>
    ''' MonetaryDW shares its underlying value with measure, so once set the two cannot be told
    ''' apart.
    ''' </summary>
    Enum DWTypes
        na
        dimension
        measure
        MonetaryDW = measure
    End Enum

    ''' <summary>
    ''' An enum of Datawarehouse Types.
    ''' </summary>
    ''' <remarks></remarks>
    Private mDWType As DWTypes = DWTypes.na
    Private mstrDWType As String = "na"
    ''' <summary>
    ''' The datawarehouse function related to this column.
    ''' </summary>
    ''' <remarks></remarks>
    Private mstrDWFunction As String = ""

    ''''''''''''''''''''''
    'Column Values
    Private mstrColumnValues As String = ""
    ''' <summary>
    ''' Parsed pairs rebuilt on every set of ColumnValuesString; order and duplicate keys are kept
    ''' here.
    ''' </summary>
    Private mlstColumnValues As New List(Of KeyValuePair(Of String, String))
    ''' <summary>
    ''' Format is comma-separated key:value pairs, e.g. "A:1,B:2" gives (A,1) and (B,2); entries
    ''' without ':' are dropped, extra ':' parts are ignored ("A:1:x" gives (A,1)), spaces are kept,
    ''' and keys and values cannot contain commas.
    ''' </summary>
    <XmlAttribute("columnvalues")>
    Public Property ColumnValuesString() As String
        Get
            Return mstrColumnValues
        End Get
        Set(value As String)
            'Restoring column Values from XML Attribute
            mstrColumnValues = value
            Dim strToParse As String = value
            mlstColumnValues.Clear()
            If Not String.IsNullOrEmpty(strToParse) Then
                Dim strCurrentKeyValuePair As String = ""
                For intcounter As Int32 = 0 To strToParse.Length - 1
                    ' The last character is handled with the separators so the final pair is
                    ' flushed without a trailing comma; a trailing comma adds nothing extra.
                    If strToParse(intcounter) = "," OrElse intcounter = strToParse.Length - 1 Then
                        If strToParse(intcounter) <> "," Then
                            strCurrentKeyValuePair &= strToParse(intcounter)
                        End If
                        If Not String.IsNullOrEmpty(strCurrentKeyValuePair) Then
                            If strCurrentKeyValuePair.Contains(":") Then
                                Dim strValues As String() = strCurrentKeyValuePair.Split(New String() {":"}, StringSplitOptions.None)
                                mlstColumnValues.Add(New KeyValuePair(Of String, String)(strValues(0), strValues(1)))
                            End If
                        End If
                        strCurrentKeyValuePair = ""
                    Else
                        strCurrentKeyValuePair &= strToParse(intcounter)
                    End If
                Next
            End If
        End Set
    End Property
    ''' <summary>
    ''' Built fresh on each read, so changing the returned dictionary does not change the column; a
    ''' key repeated in the stored string makes Dictionary.Add throw ArgumentException.
    ''' </summary>
    <XmlIgnore()>
    Public ReadOnly Property ColumnValues As Dictionary(Of String, String)
        Get
            Dim lstColumnValues As New Dictionary(Of String, String)
            If mlstColumnValues IsNot Nothing Then
                For Each kvp As KeyValuePair(Of String, String) In mlstColumnValues
                    lstColumnValues.Add(kvp.Key, kvp.Value)
                Next
            End If
            Return lstColumnValues
        End Get
    End Property

    <XmlAttribute("columncategory")>
    Public Property ColumnCategory() As String
        Get
            Return mstrColumnCategory
        End Get
        Set(value As String)
            mstrColumnCategory = value
        End Set
    End Property
    Private mstrColumnCategory As String = ""
    ''''''''''''''''''''''''''''

    ''' <summary>
    ''' Gets or sets the mDWType variable.
    ''' </summary>
    ''' <remarks></remarks>
    <XmlAttribute("dwtype")> _
    Public Property DatawarehouseType() As DWTypes
        Get
            ' Serialised by member name in the dwtype attribute.
            Return mDWType
        End Get
        Set(ByVal value As DWTypes)
            mDWType = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the mstrDWFunction variable.
    ''' </summary>
    ''' <remarks></remarks>
    <XmlAttribute("dwfunction")> _
    Public Property DatawarehouseFunction() As String
        Get
            Return mstrDWFunction
        End Get
        Set(ByVal value As String)
            mstrDWFunction = value
        End Set
    End Property

    ''' <summary>
    ''' Initialises a new Static Report Column.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub New()
        ' ColumnBase's constructor runs first, then DWType is set to na again, the same value as
        ' its field initialiser.
        MyBase.New()
        mDWType = DWTypes.na
    End Sub

End Class
