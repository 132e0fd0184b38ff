Option Strict Off
Option Explicit On
''' <summary>
''' Syntax is a plain string; nothing in this class builds or checks it.
''' </summary>
Friend Class CJoinCondition
   'Purpose           :  The Join Condition Represents the ON clause of a FROM clause.
   '=========================================================================================='

   Public Syntax As String

End Class
