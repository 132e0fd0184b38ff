' Partial main-window form class holding constants, shared state fields for a loading thread,
' security settings and report sorting, plus WithEvents control fields that let handlers attach by
' name. Dispose releases the components container before the base form cleans up.
#Region " Imports "

Imports System.Threading
Imports IxtaBex.CtlBase
Imports System.ComponentModel

#End Region

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FmMain
    Inherits System.Windows.Forms.Form

#Region " Constant Declarations "

    Private Const CONST_LogFileName As String = "EldaTra.log"

    Private Const CONST_AppDriven As String = "APP_DRIVEN"
    Private Const CONST_EmptyString As String = ""
    Private Const CONST_AddRoleContinueMessage As String = "Add a Role to Continue..."

#End Region

#Region " Member Variables "

    '   Variables used

    '   Loading Thread

    Private gThreadLoading As Thread
    ''' <summary>
    ''' Set separately from gThreadLoading, so other code can check completion without inspecting
    ''' the thread.
    ''' </summary>
    Private gBlnLoadingThreadComplete As Boolean

    '   Security

    Private gBlnSecurityOn As Boolean
    Private gIntSecurityParadigm As Integer
    Private gStrPassword As String

    '   Arraylists

    Private gStrReportSortField As String
    ''' <summary>
    ''' Pairs with gStrReportSortField: the field names the sort key, and this flag picks descending
    ''' over ascending order.
    ''' </summary>
    Private gBlnReportSortDesc As Boolean

#End Region

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes MyBase.Dispose run even if disposing the components throws.
        Try
            ' When disposing is False, managed components are skipped and only the base cleanup
            ' runs.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' Container whose members are all released together in Dispose.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Friend WithEvents rbSortId As System.Windows.Forms.RadioButton
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents treeReports As System.Windows.Forms.TreeView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents chkUserOneClickSelect As System.Windows.Forms.CheckBox
    Friend WithEvents tabFunctions As System.Windows.Forms.TabPage
    Friend WithEvents chkAllowEdit As System.Windows.Forms.CheckBox
End Class
