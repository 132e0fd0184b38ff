' Defines plain data holders that carry report metadata between components, several of them
' registered under COM ProgIDs. ImportFileInfo is a serializable property bag describing one
' imported file. A RestSQLReportDefinition owns an ordered list of RestSQLSubReport objects and a
' list of Power BI data-model relationships, both kept in 1-based VB Collections. Each
' RestSQLSubReport in turn owns 0-based arrays of columns, parameters and Power BI measures that
' grow by one slot per Add call, so callers must index the two levels differently. The leaf
' classes hold only public fields filled in by the caller.
Option Explicit On

''' <summary>
''' Serializable permits formatter serialization, and inheriting MarshalByRefObject lets remoting
''' hand out a proxy instead of a copy when an instance crosses an application domain; each property
''' below is a straight get/set over its private field with no validation.
''' </summary>
<Serializable()> Public Class ImportFileInfo
    Inherits System.MarshalByRefObject

    Private m_Name As String
    Private m_Checksum As String
    Private m_Company As String
    Private m_CreationDate As String
    Private m_ExportLibVersion As String
    Private m_OriginalConnection As String
    Private m_OriginalConnectionType As String
    Private m_ReportName As String
    Private m_FilePath As String
    Private m_ReportType As String
    ''' <summary>
    ''' Revision defaults to 1 when the constructor is not given one.
    ''' </summary>
    Private m_Revision As Long
    Private m_SourceContainer As String
    Private m_SystemType As String
    Private m_TemplateName As String
    ''' <summary>
    ''' TemplateSize defaults to 0 when the constructor is not given one.
    ''' </summary>
    Private m_TemplateSize As Long
    Private m_TargetFolder As String
    Private m_TargetConnection As String

    Public Property Name() As String
        Get
            Name = m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Public Property Checksum() As String
        Get
            Checksum = m_Checksum
        End Get
        Set(ByVal Value As String)
            m_Checksum = Value
        End Set
    End Property

    Public Property Company() As String
        Get
            Company = m_Company
        End Get
        Set(ByVal Value As String)
            m_Company = Value
        End Set
    End Property

    Public Property CreationDate() As String
        Get
            CreationDate = m_CreationDate
        End Get
        Set(ByVal Value As String)
            m_CreationDate = Value
        End Set
    End Property

    Public Property ExportLibVersion() As String
        Get
            ExportLibVersion = m_ExportLibVersion
        End Get
        Set(ByVal Value As String)
            m_ExportLibVersion = Value
        End Set
    End Property

    Public Property OriginalConnection() As String
        Get
            OriginalConnection = m_OriginalConnection
        End Get
        Set(ByVal Value As String)
            m_OriginalConnection = Value
        End Set
    End Property

    Public Property OriginalConnectionType() As String
        Get
            OriginalConnectionType = m_OriginalConnectionType
        End Get
        Set(ByVal Value As String)
            m_OriginalConnectionType = Value
        End Set
    End Property

    Public Property ReportName() As String
        Get
            ReportName = m_ReportName
        End Get
        Set(ByVal Value As String)
            m_ReportName = Value
        End Set
    End Property

    Public Property FilePath() As String
        Get
            FilePath = m_FilePath
        End Get
        Set(ByVal Value As String)
            m_FilePath = Value
        End Set
    End Property

    Public Property ReportType() As String
        Get
            ReportType = m_ReportType
        End Get
        Set(ByVal Value As String)
            m_ReportType = Value
        End Set
    End Property

    Public Property Revision() As Long
        Get
            Revision = m_Revision
        End Get
        Set(ByVal Value As Long)
            m_Revision = Value
        End Set
    End Property

    Public Property SourceContainer() As String
        Get
            SourceContainer = m_SourceContainer
        End Get
        Set(ByVal Value As String)
            m_SourceContainer = Value
        End Set
    End Property

    Public Property SystemType() As String
        Get
            SystemType = m_SystemType
        End Get
        Set(ByVal Value As String)
            m_SystemType = Value
        End Set
    End Property

    Public Property TemplateName() As String
        Get
            TemplateName = m_TemplateName
        End Get
        Set(ByVal Value As String)
            m_TemplateName = Value
        End Set
    End Property

    Public Property TemplateSize() As Long
        Get
            TemplateSize = m_TemplateSize
        End Get
        Set(ByVal Value As Long)
            m_TemplateSize = Value
        End Set
    End Property

    Public Property TargetFolder() As String
        Get
            TargetFolder = m_TargetFolder
        End Get
        Set(ByVal Value As String)
            m_TargetFolder = Value
        End Set
    End Property

    Public Property TargetConnection() As String
        Get
            TargetConnection = m_TargetConnection
        End Get
        Set(ByVal Value As String)
            m_TargetConnection = Value
        End Set
    End Property


    ''' <summary>
    ''' Only the first four values are required; every other string defaults to an empty string,
    ''' Revision to 1 and TemplateSize to 0, so New ImportFileInfo("a", "b", "c", "d") yields
    ''' Revision 1, TemplateSize 0 and empty strings for the rest. The assignments below run in a
    ''' different order from the parameter list, which has no effect because each setter only stores
    ''' its value.
    ''' </summary>
    Public Sub New(ByVal Name As String, ByVal Checksum As String, ByVal Company As String, ByVal CreationDate As String, _
                   Optional ByVal ExportLibVersion As String = "", Optional ByVal OriginalConnection As String = "", _
                   Optional ByVal OriginalConnectionType As String = "", Optional ByVal ReportName As String = "", _
                   Optional ByVal FilePath As String = "", Optional ByVal ReportType As String = "", _
                    Optional ByVal Revision As Long = 1, Optional ByVal SourceContainer As String = "", _
                    Optional ByVal SystemType As String = "", Optional ByVal TemplateName As String = "", _
                    Optional ByVal TemplateSize As Long = 0, Optional ByVal TargetFolder As String = "", Optional TargetConnection As String = "")

        ' Me. is needed because every parameter shares its property's name; without it each line
        ' would assign the parameter to itself and leave the field unset.
        Me.Name = Name
        Me.ReportName = ReportName
        Me.Checksum = Checksum
        Me.Company = Company
        Me.CreationDate = CreationDate
        Me.ExportLibVersion = ExportLibVersion
        Me.OriginalConnection = OriginalConnection
        Me.OriginalConnectionType = OriginalConnectionType
        Me.SourceContainer = SourceContainer
        Me.SystemType = SystemType
        Me.TemplateName = TemplateName
        Me.TemplateSize = TemplateSize
        Me.TargetFolder = TargetFolder
        Me.TargetConnection = TargetConnection
        Me.ReportType = ReportType
        Me.FilePath = FilePath
        Me.Revision = Revision

    End Sub 'New

End Class

''' <summary>
''' ProgId fixes the name COM clients use to create this class when the assembly is registered for
''' COM interop.
''' </summary>
<System.Runtime.InteropServices.ProgId("SI.NET45.COM.RestSQLReportDefinition")>
Public Class RestSQLReportDefinition
    Public FileName As String
    Public Name As String
    Private marrSubReports() As RestSQLSubReport
    Private intSubReportIndex As Integer
    Private marrPowerBIDataModelRelationships() As RestSQLSubReportPowerBIDataModelRelationship

    Public DataServiceDefinitionPath As String
    Public ExcelWorkbookTemplate As String
    Public RestSQLIntegrationLibraryDetailsPath As String
    Public RestSQLIntegrationLibraryDetailsDllName As String
    Public RestSQLIntegrationLibraryDetailsClassId As String

    ''' <summary>
    ''' These VB Collections are 1-based and filled without keys, so items keep insertion order and
    ''' the same object can be added more than once.
    ''' </summary>
    Private mcolSubReports As New Collection
    Private mcolPowerBIDataModelRelationships As New Collection

    Private Sub Class_Initialize()
        intSubReportIndex = 0
    End Sub

    ''' <summary>
    ''' Appends without a key; the position in insertion order is the 1-based index GetSubReport
    ''' later expects.
    ''' </summary>
    Public Sub AddSubReport(ByVal SubReport As RestSQLSubReport)
        mcolSubReports.Add(SubReport)
    End Sub

    ''' <summary>
    ''' Reads the live Collection count, so it reflects items added through AddSubReport or directly
    ''' through GetSubReports.
    ''' </summary>
    Public Function SubReportCount() As Long
        Dim lngSubReportCount As Long
        lngSubReportCount = mcolSubReports.Count
        SubReportCount = lngSubReportCount
    End Function

    ''' <summary>
    ''' Index must lie between 1 and SubReportCount; 0 or a value past the count raises an error
    ''' from the Collection. Example: after three AddSubReport calls, GetSubReport(1) returns the
    ''' first and GetSubReport(3) the last.
    ''' </summary>
    Public Function GetSubReport(ByVal Index As Long) As RestSQLSubReport
        Dim objSubReport As RestSQLSubReport
        objSubReport = mcolSubReports(Index)
        GetSubReport = objSubReport
    End Function

    ''' <summary>
    ''' Returns the Collection field itself, not a copy, so items added or removed through it change
    ''' this definition and its counts.
    ''' </summary>
    Public ReadOnly Property GetSubReports() As Collection
        Get
            GetSubReports = mcolSubReports
        End Get
    End Property

    ''' <summary>
    ''' Same keyless append as AddSubReport, into the separate relationship Collection.
    ''' </summary>
    Public Sub AddPowerBIDataModelRelationship(ByVal relationship As RestSQLSubReportPowerBIDataModelRelationship)
        mcolPowerBIDataModelRelationships.Add(relationship)
    End Sub

    Public Function PowerBIDataModelRelationshipCount() As Long
        Dim lngPowerBIDataModelRelationshipCount As Long
        lngPowerBIDataModelRelationshipCount = mcolPowerBIDataModelRelationships.Count
        PowerBIDataModelRelationshipCount = lngPowerBIDataModelRelationshipCount
    End Function

    ''' <summary>
    ''' Uses the same 1-based indexing as GetSubReport, valid from 1 to
    ''' PowerBIDataModelRelationshipCount.
    ''' </summary>
    Public Function GetPowerBIDataModelRelationship(ByVal Index As Long) As RestSQLSubReportPowerBIDataModelRelationship
        Dim objPowerBIDataModelRelationship As RestSQLSubReportPowerBIDataModelRelationship
        objPowerBIDataModelRelationship = mcolPowerBIDataModelRelationships(Index)
        GetPowerBIDataModelRelationship = objPowerBIDataModelRelationship
    End Function

    ''' <summary>
    ''' Like GetSubReports, exposes the live Collection rather than a copy.
    ''' </summary>
    Public ReadOnly Property GetPowerBIDataModelRelationships() As Collection
        Get
            GetPowerBIDataModelRelationships = mcolPowerBIDataModelRelationships
        End Get
    End Property
End Class

<System.Runtime.InteropServices.ProgId("SI.NET45.COM.RestSQLSubReport")>
Public Class RestSQLSubReport
    Public Id As String
    Public Name As String
    Public TargetSheetIndex As Long
    Public SQL As String
    Private marrParamaters() As RestSQLSubReportParameter
    Private marrColumns() As RestSQLSubReportColumn
    Private marrPowerBIMeasures() As RestSQLSubReportPowerBIMeasure
    ''' <summary>
    ''' Each counter holds both the number of stored items and the next free array slot; the
    ''' matching array stays Nothing until its first Add call.
    ''' </summary>
    Private intParamaterIndex As Long
    Private intColumnIndex As Long
    Private intPowerBIMeasureIndex As Long

    Private Sub Class_Initialize()
        intParamaterIndex = 0
        intColumnIndex = 0
        intPowerBIMeasureIndex = 0
    End Sub

    ''' <summary>
    ''' The first call (counter 0) allocates a one-element array with ReDim; later calls ReDim
    ''' Preserve to one past the current upper bound, copying existing entries. Trace: the first add
    ''' stores at slot 0 and sets the count to 1; the second grows the upper bound from 0 to 1 and
    ''' stores at slot 1.
    ''' </summary>
    Public Sub AddColumn(ByVal Column As RestSQLSubReportColumn)
        If intColumnIndex <> 0 Then
            ReDim Preserve marrColumns(UBound(marrColumns) + 1)
        Else
            ReDim marrColumns(0)
        End If
        marrColumns(intColumnIndex) = Column
        intColumnIndex = intColumnIndex + 1
    End Sub

    ''' <summary>
    ''' Same growth scheme as AddColumn, applied to the parameter array and its counter.
    ''' </summary>
    Public Sub AddParamater(ByVal Paramater As RestSQLSubReportParameter)
        If intParamaterIndex <> 0 Then
            ReDim Preserve marrParamaters(UBound(marrParamaters) + 1)
        Else
            ReDim marrParamaters(0)
        End If
        marrParamaters(intParamaterIndex) = Paramater
        intParamaterIndex = intParamaterIndex + 1
    End Sub

    ''' <summary>
    ''' Same growth scheme as AddColumn, applied to the measure array and its counter.
    ''' </summary>
    Public Sub AddPowerBIMeasure(ByVal measure As RestSQLSubReportPowerBIMeasure)
        If intPowerBIMeasureIndex <> 0 Then
            ReDim Preserve marrPowerBIMeasures(UBound(marrPowerBIMeasures) + 1)
        Else
            ReDim marrPowerBIMeasures(0)
        End If
        marrPowerBIMeasures(intPowerBIMeasureIndex) = measure
        intPowerBIMeasureIndex = intPowerBIMeasureIndex + 1
    End Sub

    ''' <summary>
    ''' Counts come straight from the counters, so each equals the number of matching Add calls.
    ''' </summary>
    Public Function ParameterCount() As Long
        ParameterCount = intParamaterIndex
    End Function

    Public Function ColumnCount() As Long
        ColumnCount = intColumnIndex
    End Function

    Public Function PowerBIMeasureCount() As Long
        PowerBIMeasureCount = intPowerBIMeasureIndex
    End Function

    ''' <summary>
    ''' Index is 0-based, valid from 0 to ColumnCount - 1, unlike the 1-based sub-report lookup on
    ''' RestSQLReportDefinition; calling it before any AddColumn fails because the array is still
    ''' Nothing.
    ''' </summary>
    Public Function GetColumn(ByVal Index As Long) As RestSQLSubReportColumn
        GetColumn = marrColumns(Index)
    End Function
    ''' <summary>
    ''' Same 0-based indexing as GetColumn, valid from 0 to ParameterCount - 1.
    ''' </summary>
    Public Function GetParameter(ByVal Index As Long) As RestSQLSubReportParameter
        GetParameter = marrParamaters(Index)
    End Function
    ''' <summary>
    ''' Same 0-based indexing as GetColumn, valid from 0 to PowerBIMeasureCount - 1.
    ''' </summary>
    Public Function GetPowerBIMeasure(ByVal Index As Long) As RestSQLSubReportPowerBIMeasure
        GetPowerBIMeasure = marrPowerBIMeasures(Index)
    End Function
End Class

<System.Runtime.InteropServices.ProgId("SI.NET45.COM.RestSQLSubReportColumn")>
Public Class RestSQLSubReportColumn
    Public Name As String
    Public TType As String
    Public PowerBIDisplayFormat As String
    Public PowerBISortByColumn As String
    Private Sub Class_Initialize()
    End Sub
End Class
<System.Runtime.InteropServices.ProgId("SI.NET45.COM.RestSQLSubReportParameter")>
Public Class RestSQLSubReportParameter
    Public Id As String
    Public Name As String
    Public Type As String
    Public LookupSQL As String
    Private Sub Class_Initialize()
    End Sub
End Class
''' <summary>
''' Links a column of one table to a column of another purely by name; nothing here checks the names
''' against any sub-report or column.
''' </summary>
<System.Runtime.InteropServices.ProgId("SI.NET45.COM.RestSQLSubReportPowerBIDataModelRelationship")>
Public Class RestSQLSubReportPowerBIDataModelRelationship
    Public FromTableName As String
    Public FromColumnName As String
    Public ToTableName As String
    Public ToColumnName As String
    Private Sub Class_Initialize()
    End Sub
End Class
<System.Runtime.InteropServices.ProgId("SI.NET45.COM.RestSQLSubReportPowerBIMeasure")>
Public Class RestSQLSubReportPowerBIMeasure
    Public Name As String
    Public DAXExpression As String
    Public FormatString As String
    Private Sub Class_Initialize()
    End Sub
End Class
