' Common base for operand tokens, each exposing its account link text.
Option Explicit On
Option Strict On
Friend MustInherit Class AccLinkBase
    Public MustOverride ReadOnly Property Link() As String
End Class
