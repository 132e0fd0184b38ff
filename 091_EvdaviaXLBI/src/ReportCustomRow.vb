''' <summary>
'''     Represents a Report Custom Row object.
''' </summary>
Public Class ReportCustomRow

#Region "Private Member Data"
    ''' <summary> The private members that store the property values. </summary>
    Private mstrName As String
    ''' <summary>
    ''' Both lists start empty and are never replaced, so the array properties below never return
    ''' Nothing.
    ''' </summary>
    Private mlstLeftColumnValues As New List(Of ReportCustomRowColumnValue)
    Private mlstMeasureColumnValues As New List(Of ReportCustomRowColumnValue)

#End Region
#Region "Public Properties"
    ''' <summary>
    ''' Gets or sets the Name.
    ''' </summary>
    ''' <value>The Name</value>
    ''' <returns>The Name</returns>
    ''' <remarks></remarks>
    <Xml.Serialization.XmlAttribute("name")>
    Public Property Name() As String
        Get
            Return Me.mstrName
        End Get
        Set(ByVal value As String)
            Me.mstrName = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Names of the Left columns.
    ''' </summary>
    ''' <value>The Left column values.</value>
    ''' <returns>The Left column values.</returns>
    <Xml.Serialization.XmlArray("leftcolumns"), Xml.Serialization.XmlArrayItem("column")>
    Public Property LeftColumnValues() As ReportCustomRowColumnValue()
        Get
            ' Returns a copy, so changing the array does not change the row. Use the Add and
            ' Delete methods to edit it.
            Return mlstLeftColumnValues.ToArray
        End Get
        Set(ByVal value As ReportCustomRowColumnValue())
            ' The existing list is refilled rather than replaced. Assigning Nothing throws after
            ' the list has been cleared, which leaves the list empty.
            Me.mlstLeftColumnValues.Clear()
            For Each c As ReportCustomRowColumnValue In value
                mlstLeftColumnValues.Add(c)
            Next
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Names of the Measure columns.
    ''' </summary>
    ''' <value>The Measure column values.</value>
    ''' <returns>The Measure column values.</returns>
    <Xml.Serialization.XmlArray("measurecolumns"), Xml.Serialization.XmlArrayItem("column")>
    Public Property MeasureColumnValues() As ReportCustomRowColumnValue()
        Get
            Return mlstMeasureColumnValues.ToArray
        End Get
        Set(ByVal value As ReportCustomRowColumnValue())
            ' Follows the same rules as LeftColumnValues.
            Me.mlstMeasureColumnValues.Clear()
            For Each c As ReportCustomRowColumnValue In value
                mlstMeasureColumnValues.Add(c)
            Next
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Adds a column as defined by the below parameter.
    ''' </summary>
    ''' <param name="leftColumnValue">leftColumnValue.</param>
    Public Sub AddLeftColumnValue(leftColumnValue As ReportCustomRowColumnValue)
        ' Duplicates are allowed, so the same object can be added twice.
        Me.mlstLeftColumnValues.Add(leftColumnValue)
    End Sub
    ''' <summary>
    ''' Deletes a column as defined by the below parameter.
    ''' </summary>
    ''' <param name="leftColumnValue">leftColumnValue.</param>
    Public Sub DeleteLeftColumnValue(leftColumnValue As ReportCustomRowColumnValue)
        ' Removes only the first occurrence, matched by reference because the value class does not
        ' override Equals. Does nothing if the value is absent.
        Me.mlstLeftColumnValues.Remove(leftColumnValue)
    End Sub

    ''' <summary>
    ''' Adds a column as defined by the below parameter.
    ''' </summary>
    ''' <param name="measureColumnValue">measureColumnValue.</param>
    Public Sub AddMeasureColumnValue(measureColumnValue As ReportCustomRowColumnValue)
        Me.mlstMeasureColumnValues.Add(measureColumnValue)
    End Sub
    ''' <summary>
    ''' Deletes a column as defined by the below parameter.
    ''' </summary>
    ''' <param name="measureColumnValue">measureColumnValue.</param>
    Public Sub DeleteMeasureColumnValue(measureColumnValue As ReportCustomRowColumnValue)
        Me.mlstMeasureColumnValues.Remove(measureColumnValue)
    End Sub

End Class
