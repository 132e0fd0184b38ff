' Declares the nested delegate and enumeration types used by the other parts of the
' WizardReportLayoutMetro user control.
Option Strict On
#Region "Namespace"
Imports SExcel = Microsoft.Office.Interop.Excel
Imports Microsoft.Win32
Imports Microsoft.Office.Interop
Imports System.Windows.Threading
Imports System.Windows.Forms
Imports System.Windows.Media.Animation
Imports System.Windows.Controls
Imports Evdavia.Excel.Integration
Imports Evdavia.Core.Wizard
Imports Evdavia.Core.Integration.Interfaces
Imports Evdavia.Core.Reporting
Imports Evdavia.Core.Analyzer
Imports Evdavia.Core.Analyzer.Data
Imports Evdavia.Core.Interfaces
Imports Evdavia.Core.Wpf.Interfaces
Imports Evdavia.Core.Integration.Interfaces.DTO
Imports System.Windows
Imports Evdavia.Core


#End Region 'Namespace+

Partial Public Class WizardReportLayoutMetro
    Inherits System.Windows.Controls.UserControl


    ''' <summary>
    ''' Takes no parameters, like TheDelegate below, so any argument-less Sub can be bound to
    ''' either.
    ''' </summary>
    Public Delegate Sub BringFormToFrontEventHandler()
    Public Delegate Sub TheDelegate()


#Region "Enumerations"

    ''' <summary>
    ''' Grouping and quarters each have a standard and a custom value, numbered 0 to 3 in
    ''' declaration order.
    ''' </summary>
    Private Enum eContextButton
        Grouping
        Quarters
        GroupingCustom
        QuartersCustom
    End Enum

    ''' <summary>
    ''' Values are explicit. RowGrouping and PeriodsForFilter both equal 1, so comparisons and
    ''' Select Case cannot tell them from OthersMaybeTheseAreColumns.
    ''' </summary>
    Private Enum gridSelect_SelectionTypes
        RowSets = 2
        OthersMaybeTheseAreColumns = 1
        GroupByFields = 3
        ' Row groupings and the period filter pick from the data items as well
        RowGrouping = OthersMaybeTheseAreColumns
        PeriodsForFilter = OthersMaybeTheseAreColumns

    End Enum

#End Region '+Enumerations
End Class
