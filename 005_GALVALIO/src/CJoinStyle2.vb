' Holds the SQL standard ID for one join syntax behind _IJoinSyntax. The constructor stores -1 as
' an unset marker, and AssertReady raises an error while the value is still -1.
Option Strict Off
Option Explicit On
Partial Friend Class CJoinStyle2
   Implements _IJoinSyntax

   Private mlngSQLStandardID As Integer
   Private Sub Class_Initialize_Renamed()
      mlngSQLStandardID = -1
   End Sub

   Public Sub New()
      MyBase.New()
      Class_Initialize_Renamed()
   End Sub

   Private Property _IJoinSyntax_SQLStandardID() As Integer Implements _IJoinSyntax.SQLStandardID
      Get
         Return mlngSQLStandardID
      End Get
      Set(ByVal Value As Integer)
         mlngSQLStandardID = Value
      End Set
   End Property

   Private Sub AssertReady()
      If mlngSQLStandardID = -1 Then
         Err.Raise(vbObjectError, "", "SQLStandardID not set.")
      End If
   End Sub
End Class
