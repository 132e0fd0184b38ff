' Declares the nested types of the WizardReportLayout user control: a private four-member button
' enumeration and two public parameterless delegate types.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Animation

Imports System.Windows.Interop

Partial Public Class WizardReportLayout
    Inherits UserControl
    Implements iMenuChild

    ''' <summary>
    ''' Members carry explicit values, so each keeps a fixed integer from 0 to 3.
    ''' </summary>
    Private Enum eContextButton

        Grouping = 0

        Quarters = 1

        GroupingCustom = 2

        QuartersCustom = 3

    End Enum

    Public Delegate Sub BringFormToFrontEventHandler()

    Public Delegate Sub TheDelegate()

End Class
