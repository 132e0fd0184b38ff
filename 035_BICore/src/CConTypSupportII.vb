' Holds one DBMS's query-grammar capability flags, such as DISTINCT, GROUP BY, subqueries and top
' or max rows, for query-building code to read through read-only properties. The constructor first
' sets every flag to supported, except the group-by alias flag, which starts off. SetState then
' overwrites them from the current row of a support recordset. A null column keeps the same
' default the constructor would give, so a missing value never turns a capability off.
Option Strict Off
Option Explicit On
Friend Class CConTypSupportII
	''************************************************************************************
	'' Description:
	'' This class contains the support structure for query string that includes
	'' grammars that depend on DBMS capabilities such as GROUP BY, DISTINCT, ABS(), etc.
	''
	''************************************************************************************

	'Externals
	Public ID As Integer
	
	'Internals
	Private mblnLiterals As Boolean
	Private mblnDistinct As Boolean
	Private mblnScalarfunc As Boolean
	Private mblnSubquery As Boolean
	Private mblnGroupby As Boolean
	Private mblnToprows As Boolean
	Private mblnMaxrows As Boolean
	Private mblnStoredproc As Boolean
	Private mblnUseGroupByAlias As Boolean
	
	''' <summary>
	''' Reads only the current row of rstSupport; the caller must position the recordset first. If
	''' FeatureSupported(16) is false, nothing is read and the constructor defaults stay in force.
	''' </summary>
	Public Sub SetState(ByRef rstSupport As ADODB.Recordset)
		Dim rsTemp As ADODB.Recordset
		
		rsTemp = rstSupport
		If FeatureSupported(16) Then
			
			' MapNull turns a null column into True, so an unset capability counts as supported.
			mblnLiterals = MapNull(rsTemp.Fields("literals_support").Value, True)
			mblnDistinct = MapNull(rsTemp.Fields("distinct_support").Value, True)
			mblnScalarfunc = MapNull(rsTemp.Fields("scalarfunc_support").Value, True)
			mblnSubquery = MapNull(rsTemp.Fields("subquery_support").Value, True)
			mblnGroupby = MapNull(rsTemp.Fields("groupby_support").Value, True)
			mblnToprows = MapNull(rsTemp.Fields("toprows_support").Value, True)
			mblnMaxrows = MapNull(rsTemp.Fields("maxrows_support").Value, True)
			mblnStoredproc = MapNull(rsTemp.Fields("storedproc_support").Value, True)
			' The use_group_by_alias column is read only when this second check passes; otherwise
			' the flag is forced back to False rather than left as it was.
			If FeatureSupported(25) Then
				mblnUseGroupByAlias = MapNull(rsTemp.Fields("use_group_by_alias").Value, False)
			Else
				mblnUseGroupByAlias = False
			End If
			
		End If
		
		' This clears only the local copy; the caller's rstSupport reference is not changed.
		rsTemp = Nothing
		
	End Sub
	
	Public ReadOnly Property Literals() As Boolean
		Get
			Literals = mblnLiterals
		End Get
	End Property
	
	Public ReadOnly Property Distinct() As Boolean
		Get
			Distinct = mblnDistinct
		End Get
	End Property
	
	Public ReadOnly Property Scalarfunc() As Boolean
		Get
			Scalarfunc = mblnScalarfunc
		End Get
	End Property
	
	Public ReadOnly Property Subquery() As Boolean
		Get
			Subquery = mblnSubquery
		End Get
	End Property
	
	Public ReadOnly Property Groupby() As Boolean
		Get
			Groupby = mblnGroupby
		End Get
	End Property
	
	Public ReadOnly Property Toprows() As Boolean
		Get
			Toprows = mblnToprows
		End Get
	End Property
	
	Public ReadOnly Property Maxrows() As Boolean
		Get
			Maxrows = mblnMaxrows
		End Get
	End Property
	
	Public ReadOnly Property Storedproc() As Boolean
		Get
			Storedproc = mblnStoredproc
		End Get
	End Property
	
	Public ReadOnly Property GroupByAlias() As Boolean
		Get
			GroupByAlias = mblnUseGroupByAlias
		End Get
	End Property
	
	''' <summary>
	''' These defaults apply until SetState succeeds, so a fresh instance reports all features
	''' supported and no group-by alias.
	''' </summary>
	Private Sub Class_Initialize_Renamed()
		'Initialise intenal variables
		mblnLiterals = True
		mblnDistinct = True
		mblnScalarfunc = True
		mblnSubquery = True
		mblnGroupby = True
		mblnToprows = True
		mblnMaxrows = True
		mblnStoredproc = True
		mblnUseGroupByAlias = False
		
	End Sub
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
End Class
