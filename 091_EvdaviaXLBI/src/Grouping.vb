' Holds one grouping's settings as public fields, with GroupingType marking it as data, a
' calculation or a spacer.
Imports System
Imports System.Xml.Serialization

Public Class Grouping
    Public GroupingType As Type '1 = Data, 2 = Calc, 3 = Spacer
    Public ID As String
    Public Name As String
    Public Calc As String
    Public SwitchSign As Boolean
    Public HandleDivisionByZero As Boolean

    Public Enum Type
        Data = 1
        Calc = 2
        Spacer = 3
    End Enum
End Class
