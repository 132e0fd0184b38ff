Option Strict Off
Option Explicit On
Partial Friend Class CJoinStyle1
   Implements _IJoinSyntax

   '=========================================================================================='
   'Class     :  CJoinStyle1  (ODBC?)
   'Purpose   :  Reflect the difference in the resulting join string.

   '    Class   -methods     GetJoinKeyWord  returns LEFT JOIN or RIGHT JOIN, FULL OUTER JOIN,
   '                             INNER JOIN, CROSS JOIN

   'Dependancies: CJoin
   '=========================================================================================='
   '-- Member Variables

   Private mlngSQLStandardID As Integer
   Private Sub Class_Initialize_Renamed()
      ' Unset the standard ID
      ' Enforces usage of a standard in the constructor.
      mlngSQLStandardID = -1
   End Sub
   Public Sub New()
      MyBase.New()
      Class_Initialize_Renamed()
   End Sub
   ''' <summary>
   ''' For eOuter, Polarity -1 gives "RIGHT JOIN" and any other value gives "LEFT JOIN".
   ''' SQLStandardID is not consulted, so every standard gets the same keyword. A join type outside
   ''' 1 to 4 matches no Switch pair and yields Nothing.
   ''' </summary>
   Private Function GetJoinKeyWord(ByVal eJT As CJoin.eJoinType, Optional ByVal Polarity As Integer = 1) As String

      ' Returns the text for the join condition.

      ' SQL standard defines the following...
      ' Cross, FullOuter, Inner, Left Outer, Union.

      ' There is no literature supporting SQLStandardID at the command line
      ' and i believe that we will find in the end that these standards have
      ' been over specified, and wrote them off in the future on this bases.

      ' We need to identify if we want to test on specific drivers, and if so...
      ' we need to call in their technical people and pressure them to document
      ' the protocol fro invoking specific drivers before the conn is opened.

      GetJoinKeyWord = Switch(eJT = CJoin.eJoinType.eCross, "CROSS JOIN", eJT = CJoin.eJoinType.eFullOuter, "FULL OUTER JOIN", eJT = CJoin.eJoinType.eInner, "INNER JOIN", eJT = CJoin.eJoinType.eOuter, IIf(Polarity = -1, "RIGHT JOIN", "LEFT JOIN"))

   End Function

   ' *****************************************************
   ' Implement common properties between all join classes.
   '

   '********************************************************************************
   ' SQLStandardID
   '
   '********************************************************************************
   Private Property SQLStandardID() As Integer Implements _IJoinSyntax.SQLStandardID
      Get
         ' The property is Private, so it is read and set only through _IJoinSyntax.
         Return mlngSQLStandardID
      End Get
      Set(ByVal Value As Integer)
         mlngSQLStandardID = Value
      End Set
   End Property

   '********************************************************************************
   ' AssertReady
   '
   '********************************************************************************
   Private Sub AssertReady()
      ' Only -1 counts as unset, so an explicit 0 is accepted as a standard.
      If mlngSQLStandardID = -1 Then
         ' Raise that this value has not been set
         Err.Raise(vbObjectError, "", "SQLStandardID not set.")
      End If
   End Sub

End Class
