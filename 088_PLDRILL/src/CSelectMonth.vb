' Option Strict Off lets the late-bound lookup of "Months" on the passed object compile, and its
' Value is returned converted to String.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop

<ProgId("CSelectMonth_NET.CSelectMonth")>
Public Class CSelectMonth

    Public Function GetMonthSelection(ByRef TheBook As Object) As String
        ' 20060503 ... Using LateBinding for the Excel object ...
        Return TheBook.ranges("Months").Value
    End Function
End Class
