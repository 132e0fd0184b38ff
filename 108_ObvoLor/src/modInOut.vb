' Keeps module-wide globals and a lazily created resource holder. The module constructor calls
' Main, which creates GLOB and gives it a logger whose file is named after the assembly in the
' application folder. Trace calls do nothing, and errors only show a message box.
Imports VB = Microsoft.VisualBasic
Imports PL.API
Imports PLTXN.API
Imports PLINV.API
Imports PLCI.API
Imports PLSVC.API
Module modInOut
Public GLOB As CGlobals
Public GData As CData
Public gblnTracing As Boolean
Private _GRES As CResxImp
Public IsAllaRixBI As Boolean
    'Resx Global

    Public Property GRES() As CResxImp
        Get
            ' Created on first read with an empty resource collection, so assigning Nothing makes
            ' the next read build a fresh one.
            If _GRES Is Nothing Then
                _GRES = New CResxImp
                _GRES.ResourcesCollection = New Collection
            End If
            Return _GRES
        End Get
        Set(ByVal value As CResxImp)
            _GRES = value
        End Set
    End Property

    Public Function IsBICore() As Boolean
        Return True
    End Function

''' <summary>
''' As the module's shared constructor, this runs once before any member is first used, so GLOB
''' exists early.
''' </summary>
Sub New()
        Main()

    End Sub

    Sub Main()
        Dim oLogger As CLogging
        oLogger = New CLogging
        Dim LogName As String
        GLOB = New CGlobals

        LogName = WrapPath(My.Application.Info.DirectoryPath) & My.Application.Info.AssemblyName & ".log"
        oLogger.SetLogFile(LogName, False)

        GLOB.Logger = oLogger

    End Sub
    Public Function OControlStub() As CControl
        Dim oControl As CControl
        oControl = New CControl
        OControlStub = oControl

    End Function

    Sub TraceLogMsg(ByVal Msg As String, Optional ByVal ActionType As String = "CALL ROUTINE")
    End Sub
    Function AppEventErrorHandler(ByRef lngNumber As Integer, ByRef strSource As String, ByRef strDescription As String, ByRef strHelpFile As String, ByRef strHelpContext As String, Optional ByVal AttemptToLogError As Boolean = True) As Integer
        MsgBox(strDescription, MsgBoxStyle.Information, My.Application.Info.Title)
        ' Always returns Cancel, whatever the error.
        Return MsgBoxResult.Cancel

    End Function
End Module
