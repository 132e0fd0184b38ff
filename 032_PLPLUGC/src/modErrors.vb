' Defines error offset constants, an error code for a missing file, and a function that turns an
' error number, module name and extra arguments into a description.
Option Strict Off
Option Explicit On

Module modErrors

    'offsets
    Public Const OFF_SH_M_CE_I As Short = 1000
    Public Const OFF_SH_M_CE_II As Short = 2000
    Public Const OFF_SH_M_CE_IIII As Short = 3000

    'errors
    Public Const ERR_FILE_NOT_EXIST As Integer = 1

    Public Function GetErrorDescription(ByVal lngErr As Integer, ByVal strModuleName As String, ByVal ParamArray arrErrors() As Object) As String

    End Function
End Module
