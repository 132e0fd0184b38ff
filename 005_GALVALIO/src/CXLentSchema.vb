' Lists database schema items such as tables, views, columns, catalogs, cubes, dimensions and
' measures as a browsable recordset behind PLLIB.IBrowsable. A caller sets the connection
' settings, SchemaType, SQLStandardID and Source through write-only properties, then calls
' Refresh. Refresh builds a CData connection helper and loads rstData either from modShema or from
' driver-specific table functions. The interface members then read and move through rstData, with
' Name picking the column that fits the schema type, while SSeek, IsInFilter and AddToFilter
' search or filter that same recordset.
Option Strict Off
Option Explicit On

Imports System
Imports PLLIB
Imports Microsoft.VisualBasic.Compatibility

Friend Class CXLentSchema
   Implements PLLIB.IBrowsable

   ''' <summary>
   ''' Connection helper, replaced by a new instance on every Refresh.
   ''' </summary>
   Dim oData As CData
   ''' <summary>
   ''' Shared by the navigation, naming, seek and filter members; Refresh closes it before replacing
   ''' it.
   ''' </summary>
   Dim rstData As ADODB.Recordset
   Dim moParent As PLLIB.IBrowsable
   ''' <summary>
   ''' Single child instance, created on first access to Children and reused after that.
   ''' </summary>
   Dim moChildren As PLLIB.IBrowsable
   Dim strSchemaConnection As String

   ''' <summary>
   ''' Steers both the branch Refresh takes and the column that Name reads.
   ''' </summary>
   Dim meSchemaType As eSchemaType

   ''' <summary>
   ''' Passed to modShema only for catalog, cube, dimension and measure queries.
   ''' </summary>
   Dim mvntSchemaConstraints As Object

   ''' <summary>
   ''' Source after any quoting added by the Source setter; Refresh sends it as a string to the
   ''' field query.
   ''' </summary>
   Dim mvntSource As Object
   Public ContainerType As modPLJoin.eContainerTypes
   Dim mblnEOF As Boolean
   Dim mblnBOF As Boolean

   ''' <summary>
   ''' Picks the quoting rule in the Source setter and is also passed to the field query, so it must
   ''' be set before Source.
   ''' </summary>
   Public SQLStandardID As Integer
   Public CommandTimeout As Integer
   Public SQLPlannerObject As CSQLPlanner
   ''' <summary>
   ''' Any value other than eNonProblematic sends table listing in Refresh to a dedicated function.
   ''' </summary>
   Public ProblematicDriver As enumProblematicConnectionDriver

   Dim mblnUsingPastelAutoConnectionSystem As Boolean
   Dim mlngConnectionTypeID As Integer


   ''' <summary>
   ''' Handed to CData in Refresh together with the connection string.
   ''' </summary>
   Dim mobjBridgedConnection As ADODB.Connection

   Public WriteOnly Property BridgedConnection() As ADODB.Connection
      Set(ByVal Value As ADODB.Connection)

         mobjBridgedConnection = Value

      End Set
   End Property

   ''' <summary>
   ''' Refresh passes values 6 to 9 directly to modShema.GetDataContainer as its schema selector, so
   ''' these numbers matter outside this class.
   ''' </summary>
   Enum eSchemaType
      eContainer = 1
      eField = 2
      eContainerView = 3
      eFieldStoredProc = 4
      eTableOrView = 5
      eCatalogs = 6
      eCubes = 7
      eDimensions = 8
      eMeasures = 9
      eFieldSQLQuery = 10
   End Enum

   Enum enumProblematicConnectionDriver
      eNonProblematic = 0
      eSage50v13 = 1
      eSage50v14 = 2
      eSage50v15 = 3
      eSage50v20 = 4
   End Enum
   '' IBrowsable Interface Implementation

   Private ReadOnly Property BOF() As Boolean Implements PLLIB.IBrowsable.BOF
      Get
         BOF = rstData.BOF
      End Get
   End Property

   ''' <summary>
   ''' Creates the child on first use, then points its Parent back at this instance on every read.
   ''' </summary>
   Private ReadOnly Property Children() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Children
      Get
         If moChildren Is Nothing Then
            moChildren = New CXLentSchema
         End If
         moChildren.Parent = Me
         Children = moChildren
      End Get
   End Property

   Private ReadOnly Property Item(ByVal Name As String) As Object Implements PLLIB.IBrowsable.Item
      Get
      End Get
   End Property

   Private ReadOnly Property EOF() As Boolean Implements PLLIB.IBrowsable.EOF
      Get
         EOF = rstData.EOF
      End Get
   End Property

   Private ReadOnly Property ID() As Integer Implements PLLIB.IBrowsable.ID
      Get
         ' Needs a column named ID in the recordset; SSeek searches on the same column.
         ID = rstData.Fields("ID").Value
      End Get
   End Property
   Private Property Level() As Integer Implements PLLIB.IBrowsable.Level
      Get
      End Get
      Set(ByVal Value As Integer)
      End Set
   End Property

   Private ReadOnly Property Name() As String Implements PLLIB.IBrowsable.Name
      Get

         ' Chooses the name column for the schema type; for a type not listed here the result
         ' stays Nothing.
         If meSchemaType = eSchemaType.eContainer Or meSchemaType = eSchemaType.eContainerView Or meSchemaType = eSchemaType.eTableOrView Then
            Name = rstData.Fields("TABLE_NAME").Value
         ElseIf meSchemaType = eSchemaType.eField Or meSchemaType = eSchemaType.eFieldStoredProc Or meSchemaType = eSchemaType.eFieldSQLQuery Then
            Name = rstData.Fields("COLUMN_NAME").Value
         ElseIf meSchemaType = eSchemaType.eCatalogs Then
            Name = rstData.Fields("CATALOG_NAME").Value
         ElseIf meSchemaType = eSchemaType.eCubes Then
            Name = rstData.Fields("CUBE_NAME").Value
         ElseIf meSchemaType = eSchemaType.eDimensions Then
            Name = rstData.Fields("DIMENSION_NAME").Value
         ElseIf meSchemaType = eSchemaType.eMeasures Then
            Name = rstData.Fields("MEASURE_NAME").Value
         End If

      End Get
   End Property

   Private ReadOnly Property NoData() As Boolean Implements PLLIB.IBrowsable.NoData
      Get
         ' True only when BOF and EOF are both set, which is how ADO reports an empty recordset.
         NoData = (rstData.EOF And rstData.BOF)
      End Get
   End Property

   Private Property Parent() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Parent
      Get
         Parent = moParent
      End Get
      Set(ByVal Value As PLLIB.IBrowsable)
         moParent = Value
      End Set
   End Property
   Private ReadOnly Property RawData() As ADOR.Recordset Implements PLLIB.IBrowsable.RawData
      Get
         RawData = rstData
      End Get
   End Property

   WriteOnly Property ConnectionString() As String
      Set(ByVal Value As String)
         strSchemaConnection = Value
      End Set
   End Property

   WriteOnly Property SchemaType() As eSchemaType
      Set(ByVal Value As eSchemaType)
         meSchemaType = Value
      End Set
   End Property
   WriteOnly Property SchemaConstraints() As Object
      Set(ByVal Value As Object)
         mvntSchemaConstraints = Value
      End Set
   End Property

   WriteOnly Property Source() As String
      Set(ByVal Value As String)

         Dim strCmd As String
         ' Lower-casing the first six characters detects a {call ...} procedure escape whatever
         ' its case.
         strCmd = LCase(Left(Value, 6))

         ' meSchemaType is read when Source is assigned, so SchemaType must be set first for a
         ' SQL-query source to skip quoting.
         If strCmd = "{call " Or meSchemaType = eSchemaType.eFieldSQLQuery Then
            ' Procedure call is ok to start with,
            ' or this is an explicitly SQL source.
         Else
            ' A name that contains a space is quoted unless it already holds the quote character,
            ' a comma, or JOIN (standards 0 to 3) or a space-padded WHERE (standards 4 to 7).
            ' Standards 1 and 3, and any unlisted value, leave it as given. Under standard 0,
            ' Order Lines becomes [Order Lines], while Orders and A JOIN B stay unchanged.
            Select Case SQLStandardID

            Case 0
               If InStr(Value, " ") > 0 And InStr(UCase(Value), "JOIN") <= 0 And InStr(Value, "[") <= 0 And InStr(Value, ",") <= 0 Then
                  Value = "[" & Value & "]"
               End If

            Case 1

            Case 2
               ' Standards 2, 4, 5 and 7 wrap the name in double quotes, so Order Lines becomes
               ' "Order Lines".
               If InStr(Value, " ") > 0 And InStr(UCase(Value), "JOIN") <= 0 And InStr(Value, Chr(34)) <= 0 And InStr(Value, ",") <= 0 Then
                  Value = Chr(34) & Value & Chr(34)
               End If

            Case 3
               If InStr(Value, " ") > 0 And InStr(UCase(Value), "JOIN") <= 0 And InStr(Value, Chr(34)) <= 0 And InStr(Value, ",") <= 0 Then
                  Value = Value
               End If

            Case 4
               ' From standard 4 on only WHERE blocks quoting, so a name containing JOIN is also
               ' quoted.
               If InStr(Value, " ") > 0 And InStr(UCase(Value), " WHERE") <= 0 And InStr(Value, Chr(34)) <= 0 And InStr(Value, ",") <= 0 Then
                  Value = Chr(34) & Value & Chr(34)
               End If

            Case 5
               If InStr(Value, " ") > 0 And InStr(UCase(Value), " WHERE") <= 0 And InStr(Value, Chr(34)) <= 0 And InStr(Value, ",") <= 0 Then
                  Value = Chr(34) & Value & Chr(34)
               End If

            Case 6
               If InStr(Value, " ") > 0 And InStr(UCase(Value), " WHERE") <= 0 And InStr(Value, "[") <= 0 And InStr(Value, ",") <= 0 Then
                  Value = "[" & Value & "]"
               End If

            Case 7
               If InStr(Value, " ") > 0 And InStr(UCase(Value), " WHERE") <= 0 And InStr(Value, Chr(34)) <= 0 And InStr(Value, ",") <= 0 Then
                  Value = Chr(34) & Value & Chr(34)
               End If

            End Select

         End If
         mvntSource = Value

      End Set
   End Property

   Private ReadOnly Property TypeKEY() As String Implements PLLIB.IBrowsable.TypeKEY
      Get
         TypeKEY = "Schema"
      End Get
   End Property

   Private ReadOnly Property TypeName() As String Implements PLLIB.IBrowsable.TypeName
      Get
         TypeName = "Schema"
      End Get
   End Property

   ''' <summary>
   ''' Forwarded to CData on each Refresh.
   ''' </summary>
   Public Property UsingPastelAutoConnectionSystem() As Boolean
      Get

         UsingPastelAutoConnectionSystem = mblnUsingPastelAutoConnectionSystem

      End Get
      Set(ByVal Value As Boolean)

         mblnUsingPastelAutoConnectionSystem = Value

      End Set
   End Property

   WriteOnly Property ConnectionTypeID() As Integer
      Set(ByVal Value As Integer)

         mlngConnectionTypeID = Value

      End Set
   End Property


   ''' <summary>
   ''' Defaults used when the caller sets nothing: table containers, CommandTimeout of 30, and no
   ''' driver workaround.
   ''' </summary>
   Private Sub Class_Initialize()

      '''''
      ' Schema definition defaults

      ContainerType = modPLJoin.eContainerTypes.eTable
      CommandTimeout = 30

      ProblematicDriver = enumProblematicConnectionDriver.eNonProblematic

   End Sub
   Public Sub New()
      MyBase.New()
      Class_Initialize()
   End Sub

   Private Sub Class_Terminate()
      ' Errors during cleanup are ignored so the references are still released.
      On Error Resume Next

      If Not rstData Is Nothing Then
         ' Closes only an open recordset, because ADO raises an error when Close is called on a
         ' closed one.
         If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
            rstData.Close()
         End If
      End If
      rstData = Nothing
      mobjBridgedConnection = Nothing

   End Sub
   Private Sub MoveFirst() Implements PLLIB.IBrowsable.MoveFirst
      ScrollData("MoveFirst")
   End Sub
   Private Sub MoveLast() Implements PLLIB.IBrowsable.MoveLast
      ScrollData("MoveLast")
   End Sub
   Private Sub MoveNext() Implements PLLIB.IBrowsable.MoveNext
      ScrollData("MoveNext")
   End Sub
   Private Sub MovePrevious() Implements PLLIB.IBrowsable.MovePrevious
   End Sub

   Private Sub Refresh() Implements PLLIB.IBrowsable.Refresh

      ' RECORDSET CREATION LOGIC
      '
      ' meSchemaType determines if the Enquiry is for a Container or
      ' for a field within the container.

      Dim blnUseSampler As Boolean
      ' Set only for the v20 driver value in the field branch, then passed to GetFieldsII.
      blnUseSampler = False

      ' A fresh CData on each call means changes made since the last Refresh to the connection
      ' string, bridged connection or auto-connection flag take effect.
      oData = New CData
      With oData
         .UsingPastelAutoConnectionSystem = mblnUsingPastelAutoConnectionSystem
         .ConnectionString = strSchemaConnection
         .BridgedConnection = mobjBridgedConnection
      End With
      ' The old recordset is closed before any branch runs, so branches that assign nothing leave
      ' rstData closed or Nothing.
      If Not (rstData Is Nothing) Then
         If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
            rstData.Close()
         End If
      End If

      ' Containers
      If meSchemaType = eSchemaType.eContainer Then

         ' Current bug fix to enable the connection from Sage50 0101 Migration Utility to the value transfer project.
         If Me.ProblematicDriver = enumProblematicConnectionDriver.eSage50v13 Then

            ' Each problematic driver value loads its table list from its own function instead of
            ' the generic schema query.
            With Me
               .rstData = GetSage50v13Tables()
            End With

         ElseIf Me.ProblematicDriver = enumProblematicConnectionDriver.eSage50v14 Then

            With Me
               .rstData = GetSage50v14Tables()
            End With

         ElseIf Me.ProblematicDriver = enumProblematicConnectionDriver.eSage50v15 Then

            With Me
               .rstData = GetSage50v15Tables()
            End With

         ElseIf Me.ProblematicDriver = enumProblematicConnectionDriver.eSage50v20 Then

            With Me
               .rstData = GetSage50v20Tables()
            End With

         Else ' GENERIC

            With Me
               ' The generic query asks modShema for table containers only.
               .rstData = modShema.GetDataContainer(oData.Connection, modPLJoin.eContainerTypes.eTable, -1, Nothing)
            End With

         End If

      ElseIf meSchemaType = eSchemaType.eContainerView Then

         With Me
            .rstData = modShema.GetDataContainer(oData.Connection, modPLJoin.eContainerTypes.eView, -1, Nothing)
         End With

      ' Tables and views
      ElseIf meSchemaType = eSchemaType.eTableOrView Then

         If ProblematicDriver = enumProblematicConnectionDriver.eSage50v13 Then

            With Me
               .rstData = GetSage50v13Tables()
            End With

         ElseIf Me.ProblematicDriver = enumProblematicConnectionDriver.eSage50v14 Then

            With Me
               .rstData = GetSage50v14Tables()
            End With

         ElseIf Me.ProblematicDriver = enumProblematicConnectionDriver.eSage50v15 Then

            With Me
               .rstData = GetSage50v15Tables()
            End With

         ElseIf Me.ProblematicDriver = enumProblematicConnectionDriver.eSage50v20 Then

            With Me
               .rstData = GetSage50v20Tables()
            End With

         Else ' GENERIC

            With Me
               ' Driver routing matches the container branch; the generic call passes -1 where
               ' that branch passes a table container type.
               .rstData = modShema.GetDataContainer(oData.Connection, -1, -1, Nothing)
            End With

         End If

      ElseIf meSchemaType = eSchemaType.eField Then

         ' A negative ContainerType raises an error before any field query runs.
         If ContainerType < 0 Then
            ' Raise an error

            If ContainerType < 0 Then
               Err.Raise(vbObjectError, "", "Program Logic Error: Invalid Container Type supplied to Schema Enquiry")
            End If

         End If

         If Me.ProblematicDriver = enumProblematicConnectionDriver.eSage50v20 Then
            blnUseSampler = True
         End If
         ' Columns are requested for Source as stored, so any quoting the setter added is part of
         ' the name sent to GetFieldsII.
         Me.rstData = modShema.GetFieldsII(oData.Connection, CStr(mvntSource), Me.ContainerType, Me.SQLStandardID, blnUseSampler)

      ElseIf meSchemaType = eSchemaType.eFieldStoredProc Then

         ' Stored Proc Support code removed June 14 2004

      ElseIf meSchemaType = eSchemaType.eFieldSQLQuery Then
         ' Disable stage for SQL
         Return

      Else
         ' Catalogs, cubes, dimensions and measures pass the schema type itself plus the stored
         ' constraints; any other type raises an error.
         If modCommonExtensions.IsIn(New Object() {eSchemaType.eCatalogs, eSchemaType.eCubes, eSchemaType.eDimensions, eSchemaType.eMeasures}, meSchemaType) Then

            Me.rstData = modShema.GetDataContainer(oData.Connection, -1, Me.meSchemaType, mvntSchemaConstraints)

         Else
            ' Raise an error
            Err.Raise(vbObjectError, "CXLentSchema", "Invalid Schema Type specified.")
         End If

      End If

   End Sub
   Private Function SSeek(ByVal ID As Integer) As Boolean Implements PLLIB.IBrowsable.SSeek
      ' Find searches forward from the current record, so the move to the first record makes the
      ' whole set searchable. SSeek(7) searches with " ID = 7", and a miss leaves EOF set and
      ' returns False.
      rstData.MoveFirst()
      rstData.Find(" ID = " & ID)
      SSeek = Not rstData.EOF
   End Function
   Sub IsInFilter(ByVal FilterField As String, ByVal AllowedValues As Object)

      Dim strTemp As String
      Dim lngCount As Integer

      strTemp = ""
      ' Clears any earlier filter first, so an argument that is not an array leaves the recordset
      ' unfiltered.
      rstData.Filter = ADODB.FilterGroupEnum.adFilterNone
      If IsArray(AllowedValues) Then
         ' Builds one OR-joined criteria string with each value in single quotes; for field TYPE
         ' with values A and B it produces TYPE = 'A' OR TYPE = 'B'.
         For lngCount = LBound(AllowedValues) To UBound(AllowedValues)
            strTemp = strTemp & FilterField & " = '" & AllowedValues(lngCount) & "'"
            If UBound(AllowedValues) <> lngCount Then
               strTemp = strTemp & " OR "
            End If
         Next
         rstData.Filter = strTemp
      End If


   End Sub

   Private Sub ScrollData(ByVal ScrollDir As String)
      ' Calls the recordset method named by ScrollDir, so every move member shares this path and
      ' each name must match an ADO Recordset method.
      CallByName(rstData, ScrollDir, Microsoft.VisualBasic.CallType.Method)
   End Sub


   ' ADDED FOR STAGE 3123
   Sub AddToFilter(ByVal NewFilter As String)

      ' An unfiltered recordset reports adFilterNone, compared here in its string form, and the
      ' new criteria then replace the filter. Otherwise they are appended, so ID > 5 after TYPE =
      ' 'A' gives TYPE = 'A' AND (ID > 5).
      If CStr(rstData.Filter) = CStr(ADODB.FilterGroupEnum.adFilterNone) Then
         rstData.Filter = NewFilter

      Else
         rstData.Filter = rstData.Filter & " AND (" & NewFilter & ")"
      End If

   End Sub

End Class
