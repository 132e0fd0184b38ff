Imports System.Windows.Controls
Imports Evdavia.NET
Imports System.Xml.XPath
Imports Evdavia.NET.IO
Imports Evdavia.NET.ReportingTrees
Imports MeldeRen.RDA
Imports Evdavia.NET.ReportingTrees.Utilities
Imports System.Windows.Media.Animation
Imports Microsoft.Office
Imports System.Windows
Imports MeldeRen.SIWizOptions
Imports Evdavia.NET.IO.UserConfiguration
Imports System.Windows.Shapes

''' <summary>
''' Interaction logic for WizardReportLayoutMetro.xaml
''' </summary>
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class WizardReportLayoutMetro
    Inherits System.Windows.Controls.UserControl
    Implements iMenuChild
    Private Const intBuffer As Integer = 8

    ' Setup Measurements for Value Units 
    Private Const dblMinItemWidth As Double = 62
    Private Const dblMaxItemWidth As Double = 100
    Private Const dblValueItemHeight As Double = 45
    Private Const dblMinItemHeight As Double = 30
    ''' <summary>
    ''' Min and max item height are both 30, so any height kept between them is always 30.
    ''' </summary>
    Private Const dblMaxItemHeight As Double = 30
    ' Setup Measurements for the Column Panels - used heavily in defining what types of all of the column based panels look like
    Private Const dblLeftColumnPanelWidth As Double = 20
    Private Const dblColumnPanelWidth As Double = 20
    Private Const dblColumnPanelHeight As Double = 66
    ' Setup Measurements for the Row Panels - used heavily in defining what types of all of the row based panels look like
    Private Const dblRowPanelWidth As Double = 90
    Private Const dblRowPanelHeight As Double = 22
    ' Setup Measurements for the Collapsed Column Panels - used heavily in defining what types of all of the column based panels look like
    Private Const dblCollapsedColumnPanelWidth As Double = 20
    ''' <summary>
    ''' The collapsed column panel is 68 high, 2 more than the expanded 66, while both are 20 wide.
    ''' </summary>
    Private Const dblCollapsedColumnPanelHeight As Double = 68
    ' Setup Measurements for the Collapsed Row Panels - used heavily in defining what types of all of the row based panels look like
    Private Const dblCollapsedRowPanelWidth As Double = 90
    ''' <summary>
    ''' The collapsed row panel is 90 by 22, the same size as the expanded row panel.
    ''' </summary>
    Private Const dblCollapsedRowPanelHeight As Double = 22
    'Setup General Variables for the Group Marker summarysearch informatoin
    Private gLstGroupMarkers As List(Of String)
    ''' <summary>
    ''' This list and gLstGroupMarkers are Nothing until new lists are assigned, so adding to or
    ''' reading either one first throws a NullReferenceException.
    ''' </summary>
    Private gLstGroupMarkersIndex As List(Of Integer)
    ' Used to set up the Buttons for Drag and Drop for the Loadout 3 properly
    Private gIntRowItemDelegateCounter As Integer

    ''' <summary>
    ''' String fields start as Nothing rather than an empty string, so calling a method on one
    ''' before it is set throws; String.IsNullOrEmpty covers both the unset and the empty case.
    ''' </summary>
    Private gStrReportFilename As String
    ''' <summary>
    ''' Starts False until set.
    ''' </summary>
    Private gBlnNewReport As Boolean

    ''' <summary>
    ''' The Implements clause ties this event to iMenuChild, so its signature is fixed by
    ''' iMenuChild.ButtonClickedEventHandler, and removing or renaming it breaks the interface the
    ''' class declares.
    ''' </summary>
    Public Event ButtonClicked As iMenuChild.ButtonClickedEventHandler Implements iMenuChild.ButtonClicked
    ''' <summary>
    ''' RaiseEvent on this event does nothing when no handler is attached.
    ''' </summary>
    Public Event BringFormToFront As BringFormToFrontEventHandler

    ''' <summary>
    ''' Nothing until assigned, so members on it cannot be reached before then.
    ''' </summary>
    Private rootParent As WizardHomeMetro

End Class
