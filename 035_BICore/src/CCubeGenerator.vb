' Builds a cube file by opening an ADO connection asynchronously with a connection string that
' carries the cube's create and populate statements, then works out why any failure happened.
' Callers set the provider, the cube file, the source connection and the statements before calling
' BuildCube. The SourceConnection setter also keeps the raw string, which is later used for row
' counts and table checks. BuildCube polls until the ConnectComplete handler or Cancel sets the
' completion flag, and raises progress events along the way. On error it either sets flags such as
' NoDataForCube or CubeFailingButContainerOK, or raises Error_Renamed.
Option Strict Off
Option Explicit On

Imports ADODB

Friend Class CCubeGenerator
	
	Private mstrCubeFile As String
	Private mstrCubeConnectStatement As String
	''' <summary>
	''' Declared WithEvents so the ConnectComplete and WillConnect handlers below fire; a fresh
	''' Connection is assigned on each build.
	''' </summary>
	Private WithEvents mconnExec As Connection
	''' <summary>
	''' Set by ConnectComplete or Cancel and polled by BuildCube's wait loop; WillConnect resets it
	''' to False.
	''' </summary>
	Private mblnComplete As Boolean
	
	Private mblnCancel As Boolean
	''' <summary>
	''' An asynchronous connect does not raise in BuildCube, so the handler stores the error here
	''' and BuildCube raises it again after the wait.
	''' </summary>
	Private mlngConnectErrorNum As Integer
	Private mstrConnectErrorDescription As String
	
	Private mstrProvider As String
	Private mstrSourceConnection As String
	''' <summary>
	''' Keeps the unmodified source string for CountRowsForInsertII and the date dimension table
	''' checks, which need a normal connection string.
	''' </summary>
	Private mstrDSNLessConnectionString As String
	Private mstrCreateStatement As String
	Private mstrPopulateStatement As String
	Private mstrRowCountSQLStatement As String
	Private mstrSelectStatement As String
	Private mblnInteractive As Boolean

    Public UIInfo As CShellUIInfo
    Public Failed As Boolean
    Public LastError As String
    Public LastErrorNum As Integer
    Public LastErrorSource As String
    Public LastNativeError As Integer
    Public NoDataForCube As Boolean
    Public NoDataForCubeMeasures As Boolean
    Public CubeFailingButContainerOK As Boolean
    Public CubeFailingContainerProblem As Boolean
    Private mblnErrorsOccurred As Boolean
    Public ConnectionTypeID As Integer
	
	Public Event CheckCubeExistence()
	Public Event DeleteCube()
	Public Event CreatingCube()
	Public Event DisConnecting()
	Public Event DisConnected()
	Public Event Complete()
	''' <summary>
	''' Raised only when the error analysis does not turn the failure into one of the public flags.
	''' </summary>
	Public Event Error_Renamed(ByVal Description As String, ByVal Number As Integer)
	Public Event AnalysingErrors()
	Public Event ErrorsAnalysed()
	
	Public Property Interactive() As Boolean
		Get
			Interactive = mblnInteractive
		End Get
		Set(ByVal Value As Boolean)
			mblnInteractive = Value
		End Set
	End Property
	
	Public Property CubeFile() As String
		Get
			CubeFile = mstrCubeFile
		End Get
		Set(ByVal Value As String)
			mstrCubeFile = Value
		End Set
	End Property
	
	Public Property Provider() As String
		Get
			Provider = mstrProvider
		End Get
		Set(ByVal Value As String)
			mstrProvider = Value
		End Set
	End Property
	
	Public Property SourceConnection() As String
		Get
			SourceConnection = mstrSourceConnection
		End Get
		Set(ByVal Value As String)
			Dim strProvider As String
			
			mstrSourceConnection = Value
			mstrDSNLessConnectionString = Value
			
			' Example: "Provider=SQLOLEDB;Data Source=x" gives strProvider "Provider=SQLOLEDB;"
			' (semicolon kept) and the remainder "Data Source=x". Without the prefix, msdasql is
			' assumed and the whole value becomes the suffix. If there is no semicolon, InStr
			' returns 0, so strProvider is empty and the whole string stays.
			If UCase(Left(mstrSourceConnection, 9)) = "PROVIDER=" Then
				strProvider = Left(mstrSourceConnection, InStr(1, mstrSourceConnection, ";"))
				mstrSourceConnection = Mid(mstrSourceConnection, InStr(1, mstrSourceConnection, ";") + 1)
			Else
				strProvider = "Provider=msdasql;"
			End If
			
			mstrSourceConnection = "SOURCE_DSN='" & strProvider & "';" & "SOURCE_DSN_SUFFIX='" & mstrSourceConnection & "'"
		End Set
	End Property
	
	Public Property CreateStatement() As String
		Get
			CreateStatement = mstrCreateStatement
		End Get
		Set(ByVal Value As String)
			mstrCreateStatement = Value
		End Set
	End Property
	
	Public Property PopulateStatement() As String
		Get
			PopulateStatement = mstrPopulateStatement
		End Get
		Set(ByVal Value As String)
			mstrPopulateStatement = Value
		End Set
	End Property

	Public Property RowCountSQLStatement() As String
		Get
			RowCountSQLStatement = mstrRowCountSQLStatement
		End Get
		Set(ByVal Value As String)
			mstrRowCountSQLStatement = Value
		End Set
	End Property
	
	Public Property SelectStatement() As String
		Get
			SelectStatement = mstrSelectStatement
		End Get
		Set(ByVal Value As String)
			mstrSelectStatement = Value
		End Set
	End Property
	
	Public ReadOnly Property CubeConnectStatement() As String
		Get
			Dim strTemp As String
			
			' The sections are separated by semicolons and blank lines, and the populate statement
			' follows the create statement; the whole text is passed straight to Connection.Open.
			strTemp = "PROVIDER=" & mstrProvider & ";" & vbCrLf & vbCrLf & "DATA SOURCE=" & mstrCubeFile & ";" & vbCrLf & vbCrLf & mstrSourceConnection & ";" & vbCrLf & vbCrLf & "CREATECUBE=" & vbCrLf & mstrCreateStatement & ";" & vbCrLf & vbCrLf & mstrPopulateStatement & ";" & vbCrLf & vbCrLf
			
            CubeConnectStatement = strTemp
		End Get
	End Property
	
	Public Sub BuildCube(Optional ByVal Overwrite As Boolean = True)
		On Error GoTo Build_Block
		
		Dim frmProcess As frmExecute
		
		' Only NoDataForCube, LastNativeError and the cancel flag are reset here. The other
		' failure flags keep values from earlier builds on the same instance.
		NoDataForCube = False
		LastNativeError = 0
		mblnCancel = False
		' Clears errors on the previous connection, so a failure before the new connection exists
		' (such as Kill) does not pick up a stale native error.
		If Not mconnExec Is Nothing Then
			mconnExec.Errors.Clear()
		End If
		
		If Interactive = True Then
            ' frmProcess stays Nothing when not interactive, which is why every close in the error
            ' handler checks it first.
            frmProcess = modPLGUI.SetInterActiveGUI(Me, UIInfo, "Generating Cube " & CubeFile, False)
		End If
		
		If Overwrite Then
			RaiseEvent CheckCubeExistence()
			If modCommonExtensionsIII.DoesFileExist(mstrCubeFile, False) = True Then
				RaiseEvent DeleteCube()
				' If the file cannot be deleted, Kill raises and control jumps to Build_Block.
				Kill(mstrCubeFile)
			End If
		End If
		
		RaiseEvent CreatingCube()
		mconnExec = New ADODB.Connection
		mblnComplete = False
		mlngConnectErrorNum = 0
		mstrConnectErrorDescription = ""
		
		' With adAsyncConnect the call returns at once; completion and errors arrive through
		' ConnectComplete.
		mconnExec.Open(CubeConnectStatement, "", "", ConnectOptionEnum.adAsyncConnect)
		
		' Exits only once mblnComplete is True, so a connect that never completes and is never
		' cancelled keeps this loop running.
		Do While Not mblnComplete
			modCommonExtensionsIII.DelaySleep((100), True, 10)
		Loop 
		
		' A cancel takes precedence over any stored connect error; the build ends normally with
		' Failed set and no error raised.
		If mblnCancel Then
			Failed = True
		ElseIf mlngConnectErrorNum <> 0 Then
			' Raising the stored error sends asynchronous failures into the same analysis as
			' synchronous ones.
			Err.Raise(mlngConnectErrorNum, , mstrConnectErrorDescription)
		End If
		
		RaiseEvent DisConnecting()
		If mconnExec.State = ObjectStateEnum.adStateOpen Then
			mconnExec.Close()
		End If
		
		RaiseEvent DisConnected()
		
		RaiseEvent Complete()
		
		If Interactive = True Then
			frmProcess.Close()
			frmProcess = Nothing
		End If
		Exit Sub
		
' The checks below run in order and the first match wins, so changing their order changes which
' flag is set.
Build_Block: 
		Failed = True
		LastError = Err.Description
        LastErrorNum = Err.Number
		mblnErrorsOccurred = True
        If Not mconnExec Is Nothing Then
            If mconnExec.Errors.Count > 0 Then
                ' Only the first ADO error's native code is kept; the exchange rate test below
                ' depends on it.
                LastNativeError = mconnExec.Errors(0).NativeError
            End If
        End If
		RaiseEvent AnalysingErrors()
		' This error number is treated as no data for the measures: that flag is set, the other
		' two are cleared, and Error_Renamed is not raised.
		If LastErrorNum = -2147217900 Then
			RaiseEvent ErrorsAnalysed()
			If Interactive = True Then
				If Not frmProcess Is Nothing Then
					frmProcess.Close()
					frmProcess = Nothing
				End If
			End If
			NoDataForCubeMeasures = True
			NoDataForCube = False
			CubeFailingContainerProblem = False
		ElseIf MissngRequiredDateDimensionTable(RowCountSQLStatement, GetSourceDBConnection) Then
			Dim objError As Object
			' The message comes from the admin error catalogue by key, with the missing table name
			' filled in.
			objError = GLOB.AXLentAdmin.Errors("ALC_DATE_DIM_TABLE_DOES_NOT_EXIST")
			LastError = objError.DDescription(New Object() {"ixmerix_tbl_date_dimension"})
			LastErrorNum = objError.Number
			RaiseEvent Error_Renamed(LastError, LastErrorNum)
			objError = Nothing
			RaiseEvent ErrorsAnalysed()
			If Interactive = True Then
				If Not frmProcess Is Nothing Then
					frmProcess.Close()
					frmProcess = Nothing
				End If
			End If
		ElseIf MissngRequiredDateDimensionTableII(RowCountSQLStatement, GetSourceDBConnection) Then 
			Dim objError As Object
			objError = GLOB.AXLentAdmin.Errors("ALC_DATE_DIM_TABLE_II_DOES_NOT_EXIST")
			LastError = objError.DDescription(New Object() {"ixmerix_date_dim"})
			LastErrorNum = objError.Number
			RaiseEvent Error_Renamed(LastError, LastErrorNum)
			objError = Nothing
			RaiseEvent ErrorsAnalysed()
			If Interactive = True Then
				If Not frmProcess Is Nothing Then
					frmProcess.Close()
					frmProcess = Nothing
				End If
			End If
        Else
            Dim result As Integer
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' In connectionTypeID = 5, an Exchange Rate Error is the least likely thing
            ' to occur as we don't yet handle transactional data in this container
            ' Better to use the CountRowsForInsert as a check
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If (LastNativeError = 265946 And LastErrorNum = &H80004005 And ConnectionTypeID = 5) Or (LastNativeError = 265946 And (ConnectionTypeID = 5) = False) Then
                ' -1 means the count query itself failed, and the container is then flagged as the
                ' problem.
                result = CountRowsForInsertII()
                If result = -1 Then
                    RaiseEvent ErrorsAnalysed()
                    If Interactive = True Then
                        If Not frmProcess Is Nothing Then
                            frmProcess.Close()
                            frmProcess = Nothing
                        End If
                    End If
                    NoDataForCube = False
                    CubeFailingContainerProblem = True
                ElseIf result = 0 Then
                    RaiseEvent ErrorsAnalysed()
                    If Interactive = True Then
                        If Not frmProcess Is Nothing Then
                            frmProcess.Close()
                            frmProcess = Nothing
                        End If
                    End If
                    NoDataForCube = True
                ElseIf result > 0 Then
                    RaiseEvent ErrorsAnalysed()
                    If Interactive = True Then
                        If Not frmProcess Is Nothing Then
                            frmProcess.Close()
                            frmProcess = Nothing
                        End If
                    End If
                    NoDataForCube = False
                    CubeFailingButContainerOK = True
                Else
                    RaiseEvent ErrorsAnalysed()
                    If Interactive = True Then
                        If Not frmProcess Is Nothing Then
                            frmProcess.Close()
                            frmProcess = Nothing
                        End If
                    End If
                    RaiseEvent Error_Renamed(LastError, LastErrorNum)
                End If
            Else
                RaiseEvent ErrorsAnalysed()
                If Interactive = True Then
                    If Not frmProcess Is Nothing Then
                        frmProcess.Close()
                        frmProcess = Nothing
                    End If
                End If
                RaiseEvent Error_Renamed(LastError, LastErrorNum)
            End If
		End If
	End Sub
	
	Private Sub Class_Initialize()
		' Builds are interactive by default, so callers must set Interactive to False to avoid the
		' progress form.
		Interactive = True
	End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize()
    End Sub
	
	Private Sub mconnExec_ConnectComplete(ByVal pError As ADODB.Error, ByRef adStatus As ADODB.EventStatusEnum, ByVal pConnection As ADODB.Connection) Handles mconnExec.ConnectComplete
		' The completion flag is set whether or not the connect succeeded; error details are
		' stored only when ADO reports errors with an error object.
		If adStatus = ADODB.EventStatusEnum.adStatusErrorsOccurred And Not pError Is Nothing Then
			mlngConnectErrorNum = pError.Number
			mstrConnectErrorDescription = pError.Description
		End If
		mblnComplete = True
	End Sub
	
	Private Sub mconnExec_WillConnect(ByRef ConnectionString As String, ByRef UserID As String, ByRef Password As String, ByRef Options As Integer, ByRef adStatus As ADODB.EventStatusEnum, ByVal pConnection As ADODB.Connection) Handles mconnExec.WillConnect
		' Keeps the wait loop waiting if a completion flag from an earlier event was already set
		' when the connect starts.
		mblnComplete = False
	End Sub
	
	Public Sub Cancel()
		' Setting the flags first, then pumping messages with DoEvents, lets BuildCube's wait loop
		' see them and exit.
		mblnComplete = True
		mblnCancel = True
		System.Windows.Forms.Application.DoEvents()
		
		mconnExec.Cancel()
	End Sub
	
	''' <summary>
	''' Returns the first field of the first row of RowCountSQLStatement converted to Integer, or -1
	''' if any step fails.
	''' </summary>
	Public Function CountRowsForInsertII() As Integer
        Dim rst As Recordset
        Dim lngCount As Integer

        On Error GoTo CountRowsForInsert_block

        ' Uses the raw connection string kept by the SourceConnection setter, not the SOURCE_DSN
        ' form built for the cube provider.
        rst = GetDataSample(mstrDSNLessConnectionString, RowCountSQLStatement, "", -1, False, -1, False, True, False, CursorLocationEnum.adUseClient, Nothing, -1, -2)
        lngCount = rst.Fields(0).Value
        If rst.State = ObjectStateEnum.adStateOpen Then
            rst.Close()
        End If
        rst = Nothing
        Return lngCount
CountRowsForInsert_block:
        Return -1
    End Function

    Private Function GetSourceDBConnection() As CData
        Dim objData As CData

        objData = New CData
        ' Only the connection string is set; the setter of CData decides when a connection is
        ' actually made.
        objData.ConnectionString = mstrDSNLessConnectionString

        GetSourceDBConnection = objData

        objData = Nothing
    End Function

    Private Function MissngRequiredDateDimensionTable(ByVal SQL As String, ByRef objData As CData) As Boolean
        ' The match ignores case and looks for the name anywhere in the SQL; the database is
        ' queried only when the name appears.
        If InStr(UCase(SQL), UCase("ixmerix_tbl_date_dimension")) > 0 Then
            If objData.DoesTableExist("ixmerix_tbl_date_dimension") = False Then
                MissngRequiredDateDimensionTable = True
            End If
        End If
    End Function

    Private Function MissngRequiredDateDimensionTableII(ByVal SQL As String, ByRef objData As CData) As Boolean
        ' Works like the check above, for the second date dimension table name; the name is
        ' matched as a substring, so it would also match inside a longer table name.
        If InStr(UCase(SQL), UCase("ixmerix_date_dim")) > 0 Then
            If objData.DoesTableExist("ixmerix_date_dim") = False Then
                MissngRequiredDateDimensionTableII = True
            End If
        End If
    End Function
End Class
