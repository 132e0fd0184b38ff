' Describes the available add-in DLLs through three arrays and creates add-in COM objects by class
' ID. The arrays match by index, so a new add-in needs an entry at the same position in all three.
' TryGetPlugInObject binds late with CreateObject. On failure it either raises a detailed error or
' returns Nothing.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Module modPLPLUGC

    'enumerations

    Public Enum eParamEditTypes
        ePPText = -1
        ePPYesyNo = -2
        ePPPositiveInteger = -3
    End Enum

    Public GDATA As Object
    Public GLOB As Object
    Public gstrSystemName As String
    Public Const SYSTEM_NAME_STANDARD As String = ""

    ''' <summary>
    ''' Win32 SetParent makes one window the child of another, with window handles passed as 32-bit
    ''' Integers.
    ''' </summary>
    Public Declare Function SetParent Lib "user32.dll" (ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As Integer

    Public Function PlugINDLLList() As Object

        PlugINDLLList = New Object() {"PLPLUGA"}

    End Function

    Public Function PlugINDLLListNames() As Object

        PlugINDLLListNames = New Object() {"Evdavia Add-In 1"}

    End Function

    Public Function PlugINDLLListDescs() As Object

        PlugINDLLListDescs = New Object() {"Evdavia Add-In 1 : Contains Excel extension functions, Tb-Sync, Publishing and OS functions."}

    End Function

    Public Function TryGetPlugInObject(ByVal CLASSID As String, ByVal RaiseErrorIfCant As Boolean) As Object

        Dim ErrDescription As String

        On Error Resume Next

        TryGetPlugInObject = VB.CreateObject(CLASSID)

        If Err.Number <> 0 Then

            ' The text is saved first because On Error GoTo 0 resets the Err object.
            ErrDescription = Err.Description

            On Error GoTo 0

            If RaiseErrorIfCant Then
                ' The error wraps the original description in brackets, so callers still see why
                ' creation failed.
                Err.Raise(vbObjectError, "Evdavia - PLPLUGC", "It was not possible to get the specified object (" & CLASSID & "). Either " & "the Add-In does not exist or it is possible that the Add-In (or version of " & "the Add-In) specified is not installed on this workstation. If this is " & "the case you may be able to correct the problem by updating your software. " & "The error returned was [" & ErrDescription & "].")
            End If

        End If

    End Function
End Module
