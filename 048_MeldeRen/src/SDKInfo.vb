''' <summary>
''' Provides access to information about Integration SDK commandline utilities.
''' </summary>
''' <remarks>This class simply delegates calls to <see>ALXLBISDK.SDKInfo</see> component.</remarks>
Public Class SDKInfo

#Region "Private instance variables"
  ''' <summary>
  ''' ProgID passed to CreateObject below; if it is not registered, CreateObject throws and the
  ''' constructor fails.
  ''' </summary>
  Private Const CLSID_COM_BRIDGE As String = "Evdavia.NET.COM.Bridge"
  Private Const CLSID_COM_BRIDGE_WRAPPER As String = "SIComBridgeWrapperNET4.SDKInfo"
  Private mstrIntegrationPath As String
  Private mstrHelpFileUrl As String
#End Region

#Region "Object creation"
  ''' <summary>
  ''' Creates an instance and inializes it with path to SDK applications.
  ''' </summary>
  ''' <param name="integrationSDKPath">Path to SDK.</param>
  ''' <param name="workbook">Parent workbook.</param>
  ''' <exception cref="System.Exception">Thrown when SDK can not be initialized.</exception>
  Public Sub New(ByVal integrationSDKPath As String, ByVal workbook As Object)
    ' Store supplied path
    mstrIntegrationPath = integrationSDKPath

    ' Create bridge
    Dim objBridgeWrapper As Object
    ' The wrapper is late-bound as Object, so a misspelt member on it fails only at run time, not
    ' at compile time.
    objBridgeWrapper = COMInteropBridgeWrapper()

    ' Create variable reader
    Dim varReader As ExcelWorkbookBridgeSessionVariableReader
    varReader = New ExcelWorkbookBridgeSessionVariableReader(workbook)

    ' Add variables to internal cache
    For Each bsv As BridgeSessionVariable In varReader.SessionVariables
      ' Keep this loop ahead of initialise: every session variable from the workbook reaches the
      ' wrapper before it is initialised with the SDK path.
      objBridgeWrapper.AddSessionVariable(bsv.Name, bsv.Value, bsv.IsPublic)
    Next bsv

    ' Initialise
    objBridgeWrapper.initialise(integrationSDKPath, "EN")

    ' Get help file URL
    mstrHelpFileUrl = objBridgeWrapper.HelpFileUrl.ToString
  End Sub

  ''' <summary>
  ''' Creates an instance of the COM interop bridge.
  ''' </summary>
  ''' <returns>Thus created and initialised bridge.</returns>
  ''' <remarks>The variable is typed <b>object</b> (as a variant) as opposed to <see>NXInteropBridge</see>! This is because the latter is a .NET assembly
  ''' which has been <i>COM-registered</i> by the installation program. Consequently, VB6 applications have no access to the underlying type (because
  ''' there is no access to .NET metadata).</remarks>
  Private Function COMInteropBridge() As Object
    Dim comBridge As Object
    comBridge = CreateObject(CLSID_COM_BRIDGE)
    Return comBridge
  End Function

  ''' <summary>
  ''' Creates an instance of the COM interop bridge wrapper.
  ''' </summary>
  ''' <returns>Thus created and initialised bridge.</returns>
  ''' <remarks>The variable is typed <b>object</b> (as a variant) as opposed to <see>NXInteropBridge</see>! This is because the latter is a .NET assembly
  ''' which has been <i>COM-registered</i> by the installation program. Consequently, VB6 applications have no access to the underlying type (because
  ''' there is no access to .NET metadata).</remarks>
  Private Function COMInteropBridgeWrapper() As Object
    Dim comBridge As Object
    comBridge = CreateObject(CLSID_COM_BRIDGE_WRAPPER)
    Return comBridge
  End Function

#End Region

  ''' <summary>
  ''' Integration SDK help file URL.
  ''' </summary>
  Public ReadOnly Property HelpFileUrl() As String
    Get
      ' Value captured at construction; it is never refreshed afterwards.
      Return mstrHelpFileUrl
    End Get
  End Property
End Class
