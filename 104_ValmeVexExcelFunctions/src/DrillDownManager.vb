' Runs a drill-down on the active cell's formula. It first checks that the formula holds exactly
' one GL function drillable to balance level, then evaluates the formula in Excel with
' CacheFunctionCallMode on and replays the cached calls with DrillMode on. If a transaction
' drill-down object exists afterwards it runs that; otherwise it builds an AccountBalanceDrillDown
' over the same MemStore. Both static flags are reset in the Finally block, so a failure does not
' leave them set.
Imports Microsoft.Office.Interop

Friend Class DrillDownManager

#Region "Constructor"
    Public Sub New(ByVal excelApp As Excel.Application, ByVal memcache As MemStore)
        _excelApp = excelApp
        _memstore = memcache
    End Sub
#End Region

#Region "Private functions"
    Private Function IsTransactionDrillDown() As Boolean
        Return Not FinancialReportingBase.GetTransactionDrillDown() Is Nothing
    End Function

#End Region

#Region "Friend functions"
    Friend Sub ExecuteDrillDownOnActiveCell()
        Try

            If String.IsNullOrEmpty(CStr(_excelApp.ActiveCell.Formula)) Then
                Throw New DrillDownException(StringResourceTable.GetStringByResourceID("ERR_DRILLDOWN_EMPTYCELL"))
            End If

            'Check if the formula has only one gl function and can be drilled down to balance level
            Dim glFunctionCount = FinancialReportingBase.GetFormulaDrillDownToBalanceSupportedGLFunctionCount(CStr(_excelApp.ActiveCell.Formula))

            If glFunctionCount = 0 Then
                Throw New DrillDownException(StringResourceTable.GetStringByResourceID("ERR_DRILLDOWN_CELLFORMULA_NOTDRILLABLE_TO_BALANCE"))
            ElseIf glFunctionCount > 1 Then
                Throw New DrillDownException(StringResourceTable.GetStringByResourceID("ERR_DRILLDOWN_CELLFORMULA_HAS_MORE_THAN_ONE_DRILLABLE_FUNCTION"))
            End If

            ' Cleared before evaluation so the balance drill-down only sees result sets produced
            ' by this formula.
            _memstore.ClearDrillToAccountBalanceLevelResultSets()

            FinancialReportingBase.ClearFunctionCallCache()
            FinancialReportingBase.CacheFunctionCallMode = True
            ' The calls made during this evaluation are the ones ExecuteCachedFunctionCalls
            ' replays below, which is why the cache was cleared just before.
            _excelApp.Evaluate(_excelApp.ActiveCell.Formula)
            FinancialReportingBase.CacheFunctionCallMode = False
            FinancialReportingBase.DrillMode = True
            Try
                FinancialReportingBase.ExecuteCachedFunctionCalls()
            Catch ex As Exception
                ' The original exception is not attached, so the caller only sees the resource
                ' message.
                Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_DRILLDOWN_CACHED_FUNCTION_EVALUATION_FAILURE"))
            End Try

            FinancialReportingBase.DrillMode = False

            If IsTransactionDrillDown() Then
                'Check if the formula has only one gl function and can be drilled down to transaction level
                glFunctionCount = FinancialReportingBase.GetFormulaDrillDownToTransactionSupportedGLFunctionCount(CStr(_excelApp.ActiveCell.Formula))
                ' Only a zero count is rejected here, because a count above one was already
                ' refused at balance level above.
                If glFunctionCount = 0 Then
                    Throw New DrillDownException(StringResourceTable.GetStringByResourceID("ERR_DRILLDOWN_CELLFORMULA_NOTDRILLABLE_TO_TRANSACTIONS"))
                End If

                Dim abdd As AccountTransactionDrillDownBase = FinancialReportingBase.GetTransactionDrillDown()
                abdd.Execute()
            Else
                Dim AccountBalanceDrill = New Global.ValmeVex.ExcelFunctions.AccountBalanceDrillDown(_excelApp, _memstore)
                AccountBalanceDrill.Execute()
            End If
        Finally
            FinancialReportingBase.DrillMode = False
            FinancialReportingBase.CacheFunctionCallMode = False
        End Try
    End Sub
#End Region

#Region "Private variables"
    Private _excelApp As Excel.Application
    Private _memstore As MemStore

#End Region

End Class
