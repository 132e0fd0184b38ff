' Defines the object model that XmlSerializer maps an XML configuration document onto. The root
' configuration element holds a data model of dimension, measure and persisted tables with their
' synchronizations, a reporting domain model, several lists, function lists, two parameter sets
' and a number of optional sections. Each class is a property bag whose attributes tie every
' property to an XML attribute, a child element or a wrapped array, and nesting follows the class
' references; ConfigQuery is reused both for lists and for domain-object load queries. The whole
' tree is built in one call through RDAConfiguration.LoadFromFile or LoadFromString. Missing
' elements leave most properties as Nothing, but several section getters on RDAConfiguration build
' a default object on first read.
Imports System.IO

Namespace ValmeVex.ExcelFunctions.Configuration

#Region "new configuration"

    ''' <summary>
    ''' One dimension table of the data model, read from a dimensiontable element: name and
    ''' datasourcename are attributes, and the columns are column elements inside a columns wrapper
    ''' element.
    ''' </summary>
    Public Class ConfigDimensionTable

        Inherits Object

        Private _Name As String

        <Xml.Serialization.XmlAttribute("name")> Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        Private _DataSourceName As String

        <Xml.Serialization.XmlAttribute("datasourcename")> Public Property DataSourceName() As String
            Get
                Return _DataSourceName
            End Get
            Set(ByVal value As String)
                _DataSourceName = value
            End Set
        End Property

        Private _DimensionColumns() As ConfigDimensionColumn

        ''' <summary>
        ''' When the columns wrapper is missing from the XML the setter is never called, so this
        ''' array stays Nothing; callers iterating it have to allow for that.
        ''' </summary>
        <Xml.Serialization.XmlArray("columns"), Xml.Serialization.XmlArrayItem("column")> Public Property DimensionColumns() As ConfigDimensionColumn()
            Get
                Return _DimensionColumns
            End Get
            Set(ByVal value As ConfigDimensionColumn())
                _DimensionColumns = value
            End Set
        End Property

    End Class


    ''' <summary>
    ''' Content of the datamodel element: four independent wrapped arrays. None of the fields has an
    ''' initializer and no getter supplies a default, so each array is Nothing whenever its wrapper
    ''' element is absent.
    ''' </summary>
    Public Class IMDBDataModelConfiguration
        Inherits Object

        Private _dimensiontables() As ConfigDimensionTable

        <Xml.Serialization.XmlArray("dimensiontables"), Xml.Serialization.XmlArrayItem("dimensiontable")> Public Property DimensionTables() As ConfigDimensionTable()
            Get
                Return _dimensiontables
            End Get
            Set(ByVal value() As ConfigDimensionTable)
                _dimensiontables = value
            End Set
        End Property

        Private _measuretables() As ConfigMeasureTable

        <Xml.Serialization.XmlArray("measuretables"), Xml.Serialization.XmlArrayItem("measuretable")> Public Property MeasureTables() As ConfigMeasureTable()
            Get
                Return _measuretables
            End Get
            Set(ByVal value() As ConfigMeasureTable)
                _measuretables = value
            End Set
        End Property

        Private _persistedtables() As ConfigPersistedTable

        <Xml.Serialization.XmlArray("persistedtables"), Xml.Serialization.XmlArrayItem("persistedtable")> Public Property PersistedTables() As ConfigPersistedTable()
            Get
                Return _persistedtables
            End Get
            Set(ByVal value() As ConfigPersistedTable)
                _persistedtables = value
            End Set
        End Property

        Private _memorymeasureandpersistedtablesyncs() As ConfigMemoryMeasureAndPersistedTableSynchronization

        ''' <summary>
        ''' The XML names differ from the property name: the wrapper element is synchronization and
        ''' each entry is a synchronize element.
        ''' </summary>
        <Xml.Serialization.XmlArray("synchronization"), Xml.Serialization.XmlArrayItem("synchronize")> Public Property MemoryMeasureAndPersistedTableSynchronizations() As ConfigMemoryMeasureAndPersistedTableSynchronization()
            Get
                Return _memorymeasureandpersistedtablesyncs
            End Get
            Set(ByVal value() As ConfigMemoryMeasureAndPersistedTableSynchronization)
                _memorymeasureandpersistedtablesyncs = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Source of a query, given only as a table name in the table attribute of the from element;
    ''' nothing else about the source is modelled here.
    ''' </summary>
    Public Class ConfigFROM

        Inherits Object

        Private _TableName As String

        <Xml.Serialization.XmlAttribute("table")> Public Property TableName() As String
            Get
                Return _TableName
            End Get
            Set(ByVal value As String)
                _TableName = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Pairs a name with an Excel formula held as plain text, stored exactly as read with no
    ''' parsing. The same class is used for both functionlist and budgetingfunctionlist entries,
    ''' which differ only in their item element name.
    ''' </summary>
    Public Class ConfigFunctionListItem

        Inherits Object

        Private _Name As String

        <Xml.Serialization.XmlAttribute("name")> Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        Private _ExcelFormula As String

        <Xml.Serialization.XmlAttribute("excelformula")> Public Property ExcelFormula() As String
            Get
                Return _ExcelFormula
            End Get
            Set(ByVal value As String)
                _ExcelFormula = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' A named list defined by a query. RDAConfiguration uses this one class for both list and
    ''' budgetinglist items, so the two sections have the same shape in XML.
    ''' </summary>
    Public Class ConfigList

        Inherits Object

        Private _Name As String

        <Xml.Serialization.XmlAttribute("name")> Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        Private _Query As ConfigQuery

        <Xml.Serialization.XmlElement("query")> Public Property Query() As ConfigQuery
            Get
                Return _Query
            End Get
            Set(ByVal value As ConfigQuery)
                _Query = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' All four attributes are kept as strings; datatype in particular is stored as raw text and is
    ''' not converted or checked when the XML is loaded.
    ''' </summary>
    Public Class ConfigMeasureColumn

        Inherits Object

        Private _Name As String

        <Xml.Serialization.XmlAttribute("name")> Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        Private _DataSourceColumn As String

        <Xml.Serialization.XmlAttribute("datasourcecolumn")> Public Property DataSourceColumn() As String
            Get
                Return _DataSourceColumn
            End Get
            Set(ByVal value As String)
                _DataSourceColumn = value
            End Set
        End Property

        Private _CrossTabName As String

        <Xml.Serialization.XmlAttribute("crosstab")> Public Property CrossTabName() As String
            Get
                Return _CrossTabName
            End Get
            Set(ByVal value As String)
                _CrossTabName = value
            End Set
        End Property

        Private _DataType As String

        <Xml.Serialization.XmlAttribute("datatype")> Public Property DataType() As String
            Get
                Return _DataType
            End Get
            Set(ByVal value As String)
                _DataType = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Unlike ConfigDimensionTable, dimension columns sit under a dimensioncolumns wrapper and
    ''' measure columns under measurecolumns, both using the item element name column. Only the
    ''' wrapper name decides which array an item is loaded into.
    ''' </summary>
    Public Class ConfigMeasureTable

        Inherits Object

        Private _Name As String

        <Xml.Serialization.XmlAttribute("name")> Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        Private _DataSourceName As String

        <Xml.Serialization.XmlAttribute("datasourcename")> Public Property DataSourceName() As String
            Get
                Return _DataSourceName
            End Get
            Set(ByVal value As String)
                _DataSourceName = value
            End Set
        End Property

        Private _DimensionColumns() As ConfigDimensionColumn

        <Xml.Serialization.XmlArray("dimensioncolumns"), Xml.Serialization.XmlArrayItem("column")> Public Property DimensionColumns() As ConfigDimensionColumn()
            Get
                Return _DimensionColumns
            End Get
            Set(ByVal value As ConfigDimensionColumn())
                _DimensionColumns = value
            End Set
        End Property

        Private _MeasureColumns() As ConfigMeasureColumn

        <Xml.Serialization.XmlArray("measurecolumns"), Xml.Serialization.XmlArrayItem("column")> Public Property MeasureColumns() As ConfigMeasureColumn()
            Get
                Return _MeasureColumns
            End Get
            Set(ByVal value As ConfigMeasureColumn())
                _MeasureColumns = value
            End Set
        End Property

        Private _DataSourceCrossTabs() As ConfigCrossTab

        <Xml.Serialization.XmlArray("datasourcecrosstabs"), Xml.Serialization.XmlArrayItem("crosstab")> Public Property DataSourceCrossTabs() As ConfigCrossTab()
            Get
                Return _DataSourceCrossTabs
            End Get
            Set(ByVal value As ConfigCrossTab())
                _DataSourceCrossTabs = value
            End Set
        End Property

        Private _DontIgnoreZeroRowsOnLoad As Boolean

        ''' <summary>
        ''' An absent attribute leaves the Boolean default False. XmlSerializer accepts true, false,
        ''' 1 or 0 as attribute text, and any other text makes deserialization of the whole document
        ''' fail.
        ''' </summary>
        <Xml.Serialization.XmlAttribute("dontignorezerorowsonload")> Public Property DontIgnoreZeroRowsOnLoad() As Boolean
            Get
                Return _DontIgnoreZeroRowsOnLoad
            End Get
            Set(ByVal value As Boolean)
                _DontIgnoreZeroRowsOnLoad = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' XmlRoot applies only when a ConfigQuery is serialized on its own. When nested, the parent's
    ''' XmlElement decides the name: query inside ConfigList, loadquery inside
    ''' ReportingDomainObjectConfig.
    ''' </summary>
    <Xml.Serialization.XmlRoot("query")> Public Class ConfigQuery

        Inherits Object

        Private _SELECTCONFIG As ConfigSELECT

        ''' <summary>
        ''' Holds the distinct and top options read from the select child element; Nothing when the
        ''' query has no select element.
        ''' </summary>
        <Xml.Serialization.XmlElement("select")> Public Property SELECTCONFIG() As ConfigSELECT
            Get
                Return _SELECTCONFIG
            End Get
            Set(ByVal value As ConfigSELECT)
                _SELECTCONFIG = value
            End Set
        End Property

        Private _SELECTColumns() As ConfigSELECTColumn

        ''' <summary>
        ''' Selected columns come from column elements inside a columns wrapper, using the same
        ''' wrapper and item names as ConfigDimensionTable but with a different item type.
        ''' </summary>
        <Xml.Serialization.XmlArray("columns"), Xml.Serialization.XmlArrayItem("column")> Public Property SELECTColumns() As ConfigSELECTColumn()
            Get
                Return _SELECTColumns
            End Get
            Set(ByVal value As ConfigSELECTColumn())
                _SELECTColumns = value
            End Set
        End Property

        Private _FROM As ConfigFROM

        <Xml.Serialization.XmlElement("from")> Public Property FROM() As ConfigFROM
            Get
                Return _FROM
            End Get
            Set(ByVal value As ConfigFROM)
                _FROM = value
            End Set
        End Property

        Private _WHEREConditions() As ConfigSELECTWHERECONDITION

        ''' <summary>
        ''' Each condition element inside the where wrapper becomes one ConfigSELECTWHERECONDITION;
        ''' with no where element the array is Nothing rather than empty.
        ''' </summary>
        <Xml.Serialization.XmlArray("where"), Xml.Serialization.XmlArrayItem("condition")> Public Property WHEREConditions() As ConfigSELECTWHERECONDITION()
            Get
                Return _WHEREConditions
            End Get
            Set(ByVal value As ConfigSELECTWHERECONDITION())
                _WHEREConditions = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Root of the document. Because of XmlRoot, the outermost element must be named configuration,
    ''' or deserialization in LoadFromString throws.
    ''' </summary>
    <Xml.Serialization.XmlRoot("configuration")> Public Class RDAConfiguration

        Inherits Object

        Private _datamodel As IMDBDataModelConfiguration

        ''' <summary>
        ''' Read from the datamodel element; Nothing when that element is absent, since this getter
        ''' builds no default.
        ''' </summary>
        <Xml.Serialization.XmlElement("datamodel")> Public Property DataModel() As IMDBDataModelConfiguration
            Get
                Return _datamodel
            End Get
            Set(ByVal value As IMDBDataModelConfiguration)
                _datamodel = value
            End Set
        End Property


        Private _ReportingDomainModel As ReportingDomainConfig

        <Xml.Serialization.XmlElement("reportingdomainmodel")> Public Property ReportingDomainModel() As ReportingDomainConfig
            Get
                Return _ReportingDomainModel
            End Get
            Set(ByVal value As ReportingDomainConfig)
                _ReportingDomainModel = value
            End Set
        End Property

        Private _lists() As ConfigList

        ''' <summary>
        ''' Lists and BudgetingLists share ConfigList; an entry is routed by its element name, list
        ''' under lists and budgetinglist under budgetinglists.
        ''' </summary>
        <Xml.Serialization.XmlArray("lists"), Xml.Serialization.XmlArrayItem("list")> Public Property Lists() As ConfigList()
            Get
                Return _lists
            End Get
            Set(ByVal value() As ConfigList)
                _lists = value
            End Set
        End Property

        Private _budgetinglists() As ConfigList

        <Xml.Serialization.XmlArray("budgetinglists"), Xml.Serialization.XmlArrayItem("budgetinglist")> Public Property BudgetingLists() As ConfigList()
            Get
                Return _budgetinglists
            End Get
            Set(ByVal value() As ConfigList)
                _budgetinglists = value
            End Set
        End Property

        Private _budgetCodeReferences() As ConfigBudgetCodeReference

        <Xml.Serialization.XmlArray("budgetcodereferences"), Xml.Serialization.XmlArrayItem("budgetcodereference")> Public Property BudgetCodeReferences() As ConfigBudgetCodeReference()
            Get
                Return _budgetCodeReferences
            End Get
            Set(ByVal value() As ConfigBudgetCodeReference)
                _budgetCodeReferences = value
            End Set
        End Property

        Private _BudgetingFunctionListItems As ConfigFunctionListItem()
        ''' <summary>
        ''' Budgeting functions are read from budgetingfunctionlistitem elements inside
        ''' budgetingfunctionlist; the plain function list below uses functionlistitem inside
        ''' functionlist, with the same item class.
        ''' </summary>
        <Xml.Serialization.XmlArray("budgetingfunctionlist"), Xml.Serialization.XmlArrayItem("budgetingfunctionlistitem")> Public Property BudgetingFunctionListItems() As ConfigFunctionListItem()
            Get
                Return _BudgetingFunctionListItems
            End Get
            Set(ByVal value() As ConfigFunctionListItem)
                _BudgetingFunctionListItems = value
            End Set
        End Property
        Private _FunctionListItems As ConfigFunctionListItem()
        <Xml.Serialization.XmlArray("functionlist"), Xml.Serialization.XmlArrayItem("functionlistitem")> Public Property FunctionListItems() As ConfigFunctionListItem()
            Get
                Return _FunctionListItems
            End Get
            Set(ByVal value() As ConfigFunctionListItem)
                _FunctionListItems = value
            End Set
        End Property


        Private _MasterParameters As MasterParametersConfiguration
        ''' <summary>
        ''' MasterParameters and ActiveBudgetParameters share one type and are told apart only by
        ''' element name, masterparameters or activebudgetparameters.
        ''' </summary>
        <Xml.Serialization.XmlElement("masterparameters")> Public Property MasterParameters() As MasterParametersConfiguration
            Get
                Return _MasterParameters
            End Get
            Set(ByVal value As MasterParametersConfiguration)
                _MasterParameters = value
            End Set
        End Property

        Private _ActiveBudgetParameters As MasterParametersConfiguration
        <Xml.Serialization.XmlElement("activebudgetparameters")> Public Property ActiveBudgetParameters() As MasterParametersConfiguration
            Get
                Return _ActiveBudgetParameters
            End Get
            Set(ByVal value As MasterParametersConfiguration)
                _ActiveBudgetParameters = value
            End Set
        End Property

        Private _refreshFormulas() As ConfigRefreshFormula

        ''' <summary>
        ''' Each refresh formula is a formula element inside the refreshformulas wrapper.
        ''' </summary>
        <Xml.Serialization.XmlArray("refreshformulas"), Xml.Serialization.XmlArrayItem("formula")> Public Property RefreshFormulas() As ConfigRefreshFormula()
            Get
                Return _refreshFormulas
            End Get
            Set(ByVal value() As ConfigRefreshFormula)
                _refreshFormulas = value
            End Set
        End Property

        Private _ReportingTreeConfig As ReportingTreeConfig
        ''' <summary>
        ''' The getter never returns Nothing. The default is built only while the field is still
        ''' Nothing, so a ReportingTreeConfig passed to the setter, including one built during
        ''' deserialization, keeps its own Type.
        ''' </summary>
        <Xml.Serialization.XmlElement("reportingtrees")> Public Property ReportingTrees() As ReportingTreeConfig
            Get
                ' Assigning Nothing through the setter does not stick: the next read builds a
                ' fresh config with Type segmented. Because the getter always yields an object,
                ' serializing an instance always writes a reportingtrees element.
                If _ReportingTreeConfig Is Nothing Then
                    _ReportingTreeConfig = New ReportingTreeConfig
                    _ReportingTreeConfig.Type = ReportingTreeConfig.ReportingTreeType.segmented
                End If
                Return _ReportingTreeConfig
            End Get
            Set(ByVal value As ReportingTreeConfig)
                _ReportingTreeConfig = value
            End Set
        End Property

        Private _LayoutGeneratorConfig As LayoutGeneratorConfig
        ''' <summary>
        ''' Same lazy-default pattern as ReportingTrees: with no layoutgenerator element, the first
        ''' read returns a config whose SupportShowDetail is True.
        ''' </summary>
        <Xml.Serialization.XmlElement("layoutgenerator")> Public Property LayoutGenerator() As LayoutGeneratorConfig
            Get
                If _LayoutGeneratorConfig Is Nothing Then
                    _LayoutGeneratorConfig = New LayoutGeneratorConfig
                    _LayoutGeneratorConfig.SupportShowDetail = True
                End If
                Return _LayoutGeneratorConfig
            End Get
            Set(ByVal value As LayoutGeneratorConfig)
                _LayoutGeneratorConfig = value
            End Set
        End Property

        Private _MissingAccountsConfig As MissingAccountsConfig
        ''' <summary>
        ''' With no missingaccounts element, the first read returns a config whose Show is True; an
        ''' assigned config keeps its own Show value.
        ''' </summary>
        <Xml.Serialization.XmlElement("missingaccounts")> Public Property MissingAccounts() As MissingAccountsConfig
            Get
                If _MissingAccountsConfig Is Nothing Then
                    _MissingAccountsConfig = New MissingAccountsConfig
                    _MissingAccountsConfig.Show = True
                End If
                Return _MissingAccountsConfig
            End Get
            Set(ByVal value As MissingAccountsConfig)
                _MissingAccountsConfig = value
            End Set
        End Property

        Private _RowSetTypeAttributes() As ConfigRowsetTypeAttribute
        ''' <summary>
        ''' Unlike the section getters above, this array has no default and stays Nothing when
        ''' rowsettypeattributes is absent.
        ''' </summary>
        <Xml.Serialization.XmlArray("rowsettypeattributes"), Xml.Serialization.XmlArrayItem("rowsettypeattribute")> Public Property RowSetTypeAttributes() As ConfigRowsetTypeAttribute()
            Get
                Return _RowSetTypeAttributes
            End Get
            Set(ByVal value() As ConfigRowsetTypeAttribute)
                _RowSetTypeAttributes = value
            End Set
        End Property

        ''' <summary>
        ''' Reads the whole file into memory with File.ReadAllText, which detects the encoding from
        ''' a byte order mark and uses UTF-8 otherwise, then hands the text to LoadFromString. A
        ''' missing or unreadable file raises the usual IO exceptions before any parsing starts.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fullXMLFilePath As String) As RDAConfiguration
            Dim xmlcontents As String = File.ReadAllText(fullXMLFilePath)
            Return LoadFromString(xmlcontents)
        End Function

        ''' <summary>
        ''' Builds a new XmlSerializer for RDAConfiguration on every call and deserializes the
        ''' complete tree from the string. Malformed XML, or a root element other than
        ''' configuration, makes Deserialize throw InvalidOperationException.
        ''' </summary>
        Public Shared Function LoadFromString(ByVal xml As String) As RDAConfiguration
            Dim sr As System.IO.StringReader
            sr = New System.IO.StringReader(xml)
            Dim x As System.Xml.Serialization.XmlSerializer
            x = New System.Xml.Serialization.XmlSerializer(GetType(RDAConfiguration))
            Return CType(x.Deserialize(sr), RDAConfiguration)
        End Function

        Private _BudgetingConfig As BudgetingConfig
        ''' <summary>
        ''' With no budgeting element, the first read returns a BudgetingConfig whose Active is
        ''' False; a deserialized one keeps whatever the XML set.
        ''' </summary>
        <Xml.Serialization.XmlElement("budgeting")> Public Property Budgeting() As BudgetingConfig
            Get
                If _BudgetingConfig Is Nothing Then
                    _BudgetingConfig = New BudgetingConfig
                    _BudgetingConfig.Active = False
                End If
                Return _BudgetingConfig
            End Get
            Set(ByVal value As BudgetingConfig)
                _BudgetingConfig = value
            End Set
        End Property

        ''' <summary>
        ''' The field is created at construction, the getter recreates it if it is Nothing, and the
        ''' setter swaps Nothing for a new instance, so this property never returns Nothing.
        ''' </summary>
        Private _FinancialEngineConfig As New FinancialEngineConfig
        <Xml.Serialization.XmlElement("financialengine")> Public Property FinancialEngine() As FinancialEngineConfig
            Get
                If _FinancialEngineConfig Is Nothing Then
                    _FinancialEngineConfig = New FinancialEngineConfig
                End If
                Return _FinancialEngineConfig
            End Get
            Set(ByVal value As FinancialEngineConfig)
                ' Assigning Nothing replaces the section with a fresh default instead of clearing
                ' it.
                If value Is Nothing Then
                    _FinancialEngineConfig = New FinancialEngineConfig
                Else
                    _FinancialEngineConfig = value
                End If
            End Set
        End Property

    End Class

    ''' <summary>
    ''' The reporting domain model: a name attribute plus data objects read from dataobject elements
    ''' inside a dataobjects wrapper.
    ''' </summary>
    Public Class ReportingDomainConfig
        Inherits Object

        Private _Name As String

        <Xml.Serialization.XmlAttribute("name")> Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        Private _DomainObjects() As ReportingDomainObjectConfig

        <Xml.Serialization.XmlArray("dataobjects"), Xml.Serialization.XmlArrayItem("dataobject")> Public Property DomainObjects() As ReportingDomainObjectConfig()
            Get
                Return _DomainObjects
            End Get
            Set(ByVal value() As ReportingDomainObjectConfig)
                _DomainObjects = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One data object of the reporting domain: its property mappings come from property elements
    ''' inside setproperties, and loadquery holds the ConfigQuery used for it.
    ''' </summary>
    Public Class ReportingDomainObjectConfig
        Inherits Object

        Private _Name As String

        <Xml.Serialization.XmlAttribute("name")> Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        Private _Properties() As ReportingDomainObjectProperty

        <Xml.Serialization.XmlArray("setproperties"), Xml.Serialization.XmlArrayItem("property")> Public Property Properties() As ReportingDomainObjectProperty()
            Get
                Return _Properties
            End Get
            Set(ByVal value() As ReportingDomainObjectProperty)
                _Properties = value
            End Set
        End Property

        Private _LoadQuery As ConfigQuery

        <Xml.Serialization.XmlElement("loadquery")> Public Property LoadQuery() As ConfigQuery
            Get
                Return _LoadQuery
            End Get
            Set(ByVal value As ConfigQuery)
                _LoadQuery = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Maps a property name to a data source name; both are plain string attributes with no
    ''' validation at load.
    ''' </summary>
    Public Class ReportingDomainObjectProperty
        Inherits Object

        Private _Name As String

        <Xml.Serialization.XmlAttribute("name")> Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        Private _DataSourceName As String

        <Xml.Serialization.XmlAttribute("datasourcename")> Public Property DataSourceName() As String
            Get
                Return _DataSourceName
            End Get
            Set(ByVal value As String)
                _DataSourceName = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' A selected column: name, an optional aggregate and an alias taken from the attribute named
    ''' as. Values are kept as strings, and a missing attribute leaves Nothing.
    ''' </summary>
    Public Class ConfigSELECTColumn

        Inherits Object

        Private _Name As String

        <Xml.Serialization.XmlAttribute("name")> Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        Private _Aggregate As String

        <Xml.Serialization.XmlAttribute("aggregate")> Public Property Aggregate() As String
            Get
                Return _Aggregate
            End Get
            Set(ByVal value As String)
                _Aggregate = value
            End Set
        End Property

        Private _AliasName As String

        <Xml.Serialization.XmlAttribute("as")> Public Property AliasName() As String
            Get
                Return _AliasName
            End Get
            Set(ByVal value As String)
                _AliasName = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' The distinct and top options are stored as raw strings, so a non-numeric top value loads
    ''' without error; any interpretation happens wherever these values are read.
    ''' </summary>
    Public Class ConfigSELECT

        Inherits Object

        Private _DISTINCT As String

        <Xml.Serialization.XmlAttribute("distinct")> Public Property DISTINCT() As String
            Get
                Return _DISTINCT
            End Get
            Set(ByVal value As String)
                _DISTINCT = value
            End Set
        End Property

        Private _TOPN As String

        <Xml.Serialization.XmlAttribute("top")> Public Property TOPN() As String
            Get
                Return _TOPN
            End Get
            Set(ByVal value As String)
                _TOPN = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' One where condition: column, comparator, value and onlyifisnotempty, all held as unparsed
    ''' strings.
    ''' </summary>
    Public Class ConfigSELECTWHERECONDITION

        Inherits Object

        Private _OnlyIfISNOTEMPTY As String

        <Xml.Serialization.XmlAttribute("onlyifisnotempty")> Public Property OnlyIfISNOTEMPTY() As String
            Get
                Return _OnlyIfISNOTEMPTY
            End Get
            Set(ByVal value As String)
                _OnlyIfISNOTEMPTY = value
            End Set
        End Property

        Private _ColumnName As String

        <Xml.Serialization.XmlAttribute("column")> Public Property ColumnName() As String
            Get
                Return _ColumnName
            End Get
            Set(ByVal value As String)
                _ColumnName = value
            End Set
        End Property

        Private _Comparator As String

        <Xml.Serialization.XmlAttribute("comparator")> Public Property Comparator() As String
            Get
                Return _Comparator
            End Get
            Set(ByVal value As String)
                _Comparator = value
            End Set
        End Property

        Private _Value As String

        <Xml.Serialization.XmlAttribute("value")> Public Property Value() As String
            Get
                Return _Value
            End Get
            Set(ByVal value As String)
                ' Inside the setter, value is the Set parameter, not this property, because the
                ' parameter is the nearer name even though VB compares names without regard to
                ' case.
                _Value = value
            End Set
        End Property

    End Class

#End Region

End Namespace
