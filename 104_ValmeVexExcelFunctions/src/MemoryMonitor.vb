''' <summary>
''' Holds two shared percentage thresholds and a shared memory-info object, and reports whether the
''' RAM percentage that object returns is above either threshold. Initialise must run before either
''' property or GetMemoryUsedPercentage, because those call into mobjExcelMemInfo, which stays
''' Nothing until then. Both comparisons are strict: with the default 50, a reading of 50 is not
''' above the reclaim threshold but 51 is. The setters check no range, so the reclaim threshold can
''' end up above the max threshold.
''' </summary>
Class MemoryMonitor
    ''' <summary>
    ''' Defaults of 50 and 70 percent, shared by every caller and changed only through the setters
    ''' below.
    ''' </summary>
    Private Shared MEMORYRECLAIM_THRESHOLD_PERCENTAGE As Long = 50
    Private Shared MAXMEMORY_THRESHOLD_PERCENTAGE As Long = 70
    Private Shared mobjExcelMemInfo As Diagnostics.ExcelMemInfo

    Friend Shared Sub Initialise()
        ' The memory-info object is built from the running Excel Application that Excel-DNA
        ' exposes, and every later reading goes through this one instance.
        mobjExcelMemInfo = New Diagnostics.ExcelMemInfo(ExcelDna.Integration.ExcelDnaUtil.Application)
    End Sub

    Friend Shared ReadOnly Property RAMAboveReclaimThreshold() As Boolean
        Get
            'As a MemoryReclaim is a complete sheet calculate it should only be used if it is absolutely necessary
            Dim lngPercentRamUsed As Long = mobjExcelMemInfo.GetPercentageOfMaxRamUsed()
            Return lngPercentRamUsed > MEMORYRECLAIM_THRESHOLD_PERCENTAGE
        End Get
    End Property

    Friend Shared ReadOnly Property RAMAboveMaxReclaimThreshold() As Boolean
        Get
            Dim lngPercentRamUsed As Long = mobjExcelMemInfo.GetPercentageOfMaxRamUsed
            Return lngPercentRamUsed > MAXMEMORY_THRESHOLD_PERCENTAGE
        End Get
    End Property

    Friend Shared Sub SetMemoryReclaimThreshold(thresholdPercentage As Long)
        MEMORYRECLAIM_THRESHOLD_PERCENTAGE = thresholdPercentage
    End Sub

    Friend Shared Sub SetMaxMemoryReclaimThreshold(thresholdPercentage As Long)
        MAXMEMORY_THRESHOLD_PERCENTAGE = thresholdPercentage
    End Sub

    Friend Shared Function GetMemoryReclaimThreshold() As Long
        Return MEMORYRECLAIM_THRESHOLD_PERCENTAGE
    End Function

    Friend Shared Function GetMaxMemoryReclaimThreshold() As Long
        Return MAXMEMORY_THRESHOLD_PERCENTAGE
    End Function

    Friend Shared Function GetMemoryUsedPercentage() As Long
        Return mobjExcelMemInfo.GetPercentageOfMaxRamUsed()
    End Function

End Class
