Option Compare Text
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Public Class CDSN

   Private Declare Function SQLDataSources Lib "ODBC32.DLL" (ByVal henv As IntPtr, ByVal fDirection As Short, ByVal szDSN As String, ByVal cbDSNMax As Short, ByRef pcbDSN As Short, ByVal szDescription As String, ByVal cbDescriptionMax As Short, ByRef pcbDescription As Short) As Short
   Private Declare Function SQLAllocEnv Lib "ODBC32.DLL" (ByRef env As IntPtr) As Short
   Private Declare Function SQLFreeEnv Lib "ODBC32.DLL" (ByVal env As IntPtr) As Short
   Private Declare Function GetSystemDirectoryA Lib "kernel32" (ByVal lpBuffer As String, ByVal nSize As Integer) As Integer

   Const SQL_SUCCESS As Integer = 0
   Const SQL_FETCH_NEXT As Integer = 1

   Public Sub TestMethod()

   End Sub
   Public Function GetDSNList(Optional ByRef Driver As String = "All")

      ' Not supporting ?Type? Parameter  8/4/2004

      GetDSNList = DSNListMatching(Driver)

   End Function
   ''' <summary>
   ''' Returns a 2-D array indexed from 1 in use: row 1 holds a running index, row 2 the DSN name
   ''' and row 3 its description, one column per match. Row 0 and column 0 stay empty. Returns
   ''' Nothing if no source matches or the ODBC environment cannot be allocated.
   ''' </summary>
   Public Function DSNListMatching(Optional ByVal sDSNType As String = "All")
      Dim sStat As Short
      Dim sDSN As New VB6.FixedLengthString(1024)
      Dim sDesc As New VB6.FixedLengthString(1024)
      Dim sOdbcDsn As String
      Dim sOdbcDesc As String
      Dim hEnv As IntPtr
      Dim sLen As Short
      Dim sDes As Short
      Dim vReturn As Object

      ' Option Compare Text already makes these comparisons case-insensitive, so "all" in any case
      ' lists every source.
      sDSNType = UCase(sDSNType)
      '**** Create Windows ODBC Environment ****
      If SQLAllocEnv(hEnv) = -1 Then
         Exit Function
      End If

      ' Loop to get all DSN up to last one (SQL_FETCH_NEXT and
      ' SQL_FETCH_FIRST can also be used to get first DSN from Environment
      Do Until sStat <> SQL_SUCCESS

         ' sStat starts at 0, so the loop always makes at least one call. Any status other than
         ' success ends it, including the end of the list.
         sStat = SQLDataSources(hEnv, SQL_FETCH_NEXT, sDSN.Value, 1024, sLen, sDesc.Value, 1024, sDes)
         ' The fixed-length buffers come back padded, so the returned lengths cut out the real
         ' text.
         sOdbcDsn = Left(sDSN.Value, sLen)
         sOdbcDesc = Left(sDesc.Value, sDes)

         ' Place all DSN for the correct type in an Array

         '**** Place all DSN in an Array ****
         If (sDSNType = UCase(sOdbcDesc) Or sDSNType = "ALL") Then
            If sStat = SQL_SUCCESS And sOdbcDsn > "" Then
               If Not IsArray(vReturn) Then
                  ' ReDim Preserve can only grow the last dimension, which is why each match is a
                  ' column and the first match starts at column 1.
                  ReDim vReturn(3, 1)
               Else
                  '**** ReDim array if the number of DSN's exceeds its size
                  ReDim Preserve vReturn(3, UBound(vReturn, 2) + 1)
               End If
               DSNListMatching = DSNListMatching + 1
               ' Put elements into the Array, if necessary resize array
               vReturn(1, UBound(vReturn, 2)) = UBound(vReturn, 2)
               vReturn(2, UBound(vReturn, 2)) = sOdbcDsn
               vReturn(3, UBound(vReturn, 2)) = sOdbcDesc

            End If
         End If

      Loop
      SQLFreeEnv(hEnv)

      DSNListMatching = vReturn
   End Function


   ''' <summary>
   ''' Returns the upper bound of the given dimension, or lDefault when avValues is not an array or
   ''' lacks that dimension. For example, Nothing with lDefault 0 gives 0.
   ''' </summary>
   Private Function zUUBound(ByRef avValues As Object, Optional ByRef lDimension As Integer = 1, Optional ByRef lDefault As Integer = 0) As Integer


      On Error GoTo Error_Renamed
      zUUBound = UBound(avValues, lDimension)

      Exit Function

Error_Renamed:

      zUUBound = lDefault

   End Function
End Class
