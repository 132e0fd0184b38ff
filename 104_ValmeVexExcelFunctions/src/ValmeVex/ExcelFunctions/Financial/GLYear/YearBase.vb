' Common base of YearSingle and YearRange, the tokens Parser turns into entries.
Option Strict On

Namespace ValmeVex.ExcelFunctions.Financial.GLYear
Public MustInherit Class YearBase

End Class
End Namespace
