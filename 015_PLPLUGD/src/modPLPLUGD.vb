' Holds the process-wide state that the plug-in's classes share: the data connection, login and
' mode flags, and lazily created globals and resource holders. It also holds helpers that raise
' named errors when the database lacks a required feature or licence. The licence checks query
' through GData, so the connection must be set first. Resources load per culture from a data file
' under the application folder, with an empty collection as the fallback.
Option Explicit On
Option Strict Off


Imports PLLIB

Module modPLPLUGD

    Public Const CONTROL_GAP As Short = 50
    Public GData As CData
    Public GSesh As Object
    Public gblnPVSDBMngrAlreadyLoaded As Boolean


    Public gstrLoggedInUser As String


    Public gblnTrialVer As Boolean
    Public gblnPastelLowVer As Boolean
    Public gblnPastelHighVer As Boolean

    Public gblnUsingSQLServerSVD As Boolean

    Private _GLOB As CGlobals
    ''' <summary>
    ''' Created on first read, so callers get Nothing only if they assign it themselves.
    ''' </summary>
    Public Property GLOB() As CGlobals
        Get
            If _GLOB Is Nothing Then _GLOB = New CGlobals
            GLOB = _GLOB
        End Get
        Set(ByVal Value As CGlobals)
            _GLOB = Value
        End Set
    End Property
    Private _GRES As CResxPLPLUGD
    ''' <summary>
    ''' Created on first read with an empty ResourcesCollection, so lookups work before any culture
    ''' is loaded.
    ''' </summary>
    Public Property GRES() As CResxPLPLUGD
        Get
            If _GRES Is Nothing Then
                _GRES = New CResxPLPLUGD
                _GRES.ResourcesCollection = New Collection()
            End If
            GRES = _GRES
        End Get
        Set(ByVal Value As CResxPLPLUGD)
            _GRES = Value
        End Set
    End Property

    Public Sub AssertMetabaseIsSecurityReady()
        If Not FeatureSupported(12) Then
            GLOB.AXLentAdmin.Errors("METABSE_NOT_SECURITY_COMPLIANT").RaiseMe()
        End If
    End Sub

    Public Sub AssertHasSecurityManagerLicense()
        ' The MAX over company rows passes through MapNull with 0 and then Math.Abs, so a stored
        ' -3 counts as 3 and passes; only a result of 0 raises.
        Dim lngLic As Integer = Math.Abs(MapNull(GData.GetDataValue("SELECT MAX(sec_licenses) FROM company"), 0))
        If lngLic <= 0 Then
            GLOB.AXLentAdmin.Errors("NO_SECURITY_LIC").RaiseMe()
        End If
    End Sub

    Public Sub AssertMetabaseIsCOMServerReady()
        If Not FeatureSupported(15) Then
            GLOB.AXLentAdmin.Errors("METABSE_NOT_COMSERVER_COMPLIANT").RaiseMe()
        End If
    End Sub

    Public Sub AssertHasCOMServerLicense()
        Dim lngLic As Integer = Math.Abs(MapNull(GData.GetDataValue("SELECT MAX(web_licenses) FROM company"), 0))
        If lngLic <= 0 Then
            GLOB.AXLentAdmin.Errors("NO_WEB_LIC").RaiseMe()
        End If
    End Sub

    Public Function IsBICore() As Boolean
        Return False
    End Function


    Public Sub TrySetResourceCollection(ByVal Culturecode As String)
        ' If loading fails, the assignment is skipped and GRES keeps its earlier collection.
        On Error Resume Next
        GRES.ResourcesCollection = GetResourceCollection(Culturecode)
    End Sub
    Private Function GetResourceCollection(ByVal Culturecode As String) As Collection
        Dim strBasePath As String
        ' For culture "fr-FR", for example, the file sought is plplugd.dat in a fr-FR folder under
        ' the application directory.
        strBasePath = WrapPath(My.Application.Info.DirectoryPath) & Culturecode & "\"

        Dim strResource As String
        strResource = "plplugd.dat"
        Dim lngResID As Integer = 0
        Dim lngLIBID As Integer = 1
        Dim lngOBJID As Integer = 2
        If strResource > "" Then
            If DoesFileExist(strBasePath & strResource, False) Then
                ' The loader is created by ProgID only when the file exists; otherwise an empty
                ' collection is returned.
                With TryGetObject("PLRESOURCE.ResourceLoader", True, "CANT_GET_OBJECT")
                    .CorePath = WrapPath(My.Application.Info.DirectoryPath)
                    GetResourceCollection = .LoadResourceCollectionVB6(strBasePath & strResource, lngResID, lngLIBID, lngOBJID)
                End With
            Else
                GetResourceCollection = New Collection()
            End If
        Else
            GetResourceCollection = New Collection()
        End If
    End Function
End Module
