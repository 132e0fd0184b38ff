Option Strict Off
Option Explicit On

Imports System.Data.OleDb

Imports ADODB
Imports PLLIB.CGblGeneral
Imports PLLIB.CSessionPLLIB
Imports PLPLUGD.CSysVarPlugIn
Imports PLPLUGD.CSessionPlugIn
Partial Module modMain
        Public GIntegrationSesh As CSession
        Public GSysVars As PLPLUGD.CSystemVariable
        Public GWSVariables As CSession

        'Master string that holds the message box caption.
        Public gstrMessageBoxCaption As String

        
        Private Const LOGIN_SEED_EXPIRY_DEFAULT As Integer = 500
        Private Const LOOKUP_LIMIT_DEFAULT As Integer = 2000
        Private Const SQL_EXEC_TIMEOUT_DEFAULT As Integer = 300 'For lookups and not system table access and userid validation
        Private Const SQL_CONNECT_TIMEOUT_DEFAULT As Integer = 30 'For initial connection to SQL Server
        Private Const SQL_LOOKUP_EXEC_TIMEOUT_DEFAULT As Integer = 30 'For lookups
        Private Const SAMPLE_DATA_DEFAULT As Short = 50
        ''' <summary>
        ''' Declared as Short, so this default and any value replacing it must stay within 32767.
        ''' </summary>
        Private Const EXCEL_BUSY_TIMEOUT_DEFAULT_DEFAULT As Short = 2000

        ''' <summary>
        ''' ADO error number raised when the OLE DB provider named in a connection string is not
        ''' installed.
        ''' </summary>
        Private Const PROVIDER_CANNOT_BE_FOUND_ERR As Integer = 3706
        Private Const BLANK_PASSWFORD_DUMMY As String = "B_L_A_N_K_P_A_S_S_W_O_R_D"
        
        ' Default width of the property window (added 20061218)
        Public Const DEFAULT_PROPS_WIDTH As Integer = 6100

        ' Default height of the property window (added 20061218)
        Public Const DEFAULT_PROPS_HEIGHT As Integer = 6500

        Public GProfiler As CProfilerPrivate

        Public GResourceManager As _IStringResourceFactory
        '---------------------------------------------------------------------
        ' Name: GIntegrator
        ' Desc: GLOBAL Integrator Object, created using factory...
        '---------------------------------------------------------------------
        Public GIntegrator As BICore.CIntegrator

    End Module
