''' <summary>
''' Decides whether the trial-limited report import, export and scheduling features have run out,
''' and builds the menu text that shows this. HasTrialFeatureExpired and
''' GetTrialableFeautureMenuSuffix first ask DoesProductSupportTrialingOfFeature, then check for a
''' free or limited licence mode for the current product. After that they call GetSafeTimeBombDays,
''' which picks a day count and a two-letter suffix for Timebomb. Both results are cached per
''' feature in Static collections keyed "F" plus the enum value, so they stay fixed for the rest of
''' the run, even after ExpireTrialFeature. AssertFeatureExpired raises a resource error naming the
''' feature once it has expired.
''' </summary>
Module modTrialFeatures

    Public Enum eTrialableFeautures
        eImportReport = 1
        eExportReport = 2
        eSchedulerCommand = 3
    End Enum

    ''' <summary>
    ''' These trial lengths in days are used only when IsAllarixBI is true; the BICore branch reads
    ''' its lengths from GIntegrator.FeatureSupport instead.
    ''' </summary>
    Private Const SAGE_RALTAZA_FEATURE_DAYS_IMPORT = 90
    Private Const SAGE_RALTAZA_FEATURE_DAYS_EXPORT = 90
    Private Const SAGE_RALTAZA_FEATURE_DAYS_SCHEDULE = 90

    ''' <summary>
    ''' The suffix identifies the feature's time bomb to Timebomb and DestroyTimebomb; any value
    ''' outside the three enum members raises a program logic error.
    ''' </summary>
    Public Function GetTrialableFeautureSuffix(ByVal Feature As eTrialableFeautures)
        Dim strFID As String
        Select Case Feature
        Case eTrialableFeautures.eImportReport
            strFID = "IM"
        Case eTrialableFeautures.eExportReport
            strFID = "EX"
        Case eTrialableFeautures.eSchedulerCommand
            strFID = "SH"
        Case Else
            Err.Raise(vbObjectError, "", "PROGRAM LOGIC ERROR : GetTrialableFeautureSuffix : FeatureID = " & CInt(Feature))
        End Select
        GetTrialableFeautureSuffix = strFID
    End Function

    Public Function HasTrialFeatureExpired(ByVal Feature As eTrialableFeautures)
        ' Static keeps the cache across calls, so the first answer for a feature is returned for
        ' the rest of the run, whatever the time bomb later reports.
        Static colTests As Collection
        If colTests Is Nothing Then colTests = New Collection
        Dim blnExpired As Boolean
        If IsInCollection(colTests, "F" & CInt(Feature)) Then
            blnExpired = colTests.Item("F" & CInt(Feature))
        Else
            'Need to check that a trial has commenced

            If DoesProductSupportTrialingOfFeature(Feature) Then
                If IsAllarixBI() Then
                    If IsAllaRixBIANDLimitedFreeLicenceMode() Then
                        Dim lngDays As Integer = GetSafeTimeBombDays(Feature)
                        ' Zero or fewer remaining days counts as expired. If Timebomb raises,
                        ' GetSafeTimeBombDays returns the Integer default of 0, so a failed check
                        ' is also treated as expired.
                        blnExpired = (lngDays <= 0)
                    Else
                        ' Outside limited free mode the feature is never treated as expired.
                        blnExpired = False
                    End If
                ElseIf IsBICore() Then
                    If GIntegrator.Licensing.FreeLicenseMode Then
                        Dim lngDays As Integer = GetSafeTimeBombDays(Feature)
                        blnExpired = (lngDays <= 0)
                    Else
                        blnExpired = False
                    End If
                Else
                    blnExpired = False
                End If
            Else
                blnExpired = False
            End If
            colTests.Add(blnExpired, "F" & CInt(Feature))
        End If
        HasTrialFeatureExpired = blnExpired
    End Function

    Private Function GetSafeTimeBombDays(ByVal Feature As eTrialableFeautures) As Integer
        ' Any error jumps to the trap, which resumes at the normal exit without setting a result,
        ' so the function then returns 0.
        On Error GoTo GetSafeTimeBombDaysTrap
        
        If IsAllarixBI() Then
            Dim lngDays As Integer
            Dim lngDaysRemaining As Integer
            Dim lngStatus As Integer
            Select Case Feature
            Case eTrialableFeautures.eExportReport
                lngDays = SAGE_RALTAZA_FEATURE_DAYS_EXPORT
            Case eTrialableFeautures.eImportReport
                lngDays = SAGE_RALTAZA_FEATURE_DAYS_IMPORT
            Case eTrialableFeautures.eSchedulerCommand
                lngDays = SAGE_RALTAZA_FEATURE_DAYS_SCHEDULE
            Case Else
                lngDays = 90
            End Select
            lngStatus = 0
            ' For example, for eExportReport, Timebomb receives the trial level, the suffix "EX"
            ' and 90 days, and its remaining-days result is returned.
            lngDaysRemaining = Timebomb(eLicenseLevel.eTrial, False, GetTrialableFeautureSuffix(Feature), False, lngDays)
            GetSafeTimeBombDays = lngDaysRemaining
            Exit Function
        ElseIf IsBICore() Then
            Dim lngDays As Integer
            Dim lngDaysRemaining As Integer
            Dim lngStatus As Integer
            Select Case Feature
            Case eTrialableFeautures.eExportReport
                lngDays = GIntegrator.FeatureSupport.TrialDaysForExport
            Case eTrialableFeautures.eImportReport
                lngDays = GIntegrator.FeatureSupport.TrialDaysForImport
            Case eTrialableFeautures.eSchedulerCommand
                lngDays = GIntegrator.FeatureSupport.TrialDaysForScheduling
            Case Else
                ' For a value outside the enum, the later GetTrialableFeautureSuffix call raises,
                ' so the trap returns 0 rather than using this 90.
                lngDays = 90
            End Select
            lngStatus = 0
            lngDaysRemaining = Timebomb(eLicenseLevel.eTrial, False, GetTrialableFeautureSuffix(Feature), False, lngDays)
            GetSafeTimeBombDays = lngDaysRemaining
            Exit Function
        Else
            Dim lngDays As Integer
            Dim lngDaysRemaining As Integer
            Dim lngStatus As Integer
            ' For other products, -1 is passed as the day count.
            GetSafeTimeBombDays = Timebomb(eLicenseLevel.eTrial, False, GetTrialableFeautureSuffix(Feature), False, -1)
            Exit Function
        End If

GetSafeTimeBombDaysNorm:
        Exit Function

GetSafeTimeBombDaysTrap:
        Resume GetSafeTimeBombDaysNorm
    End Function

    ''' <summary>
    ''' Raises for an unknown feature only in the two named product branches; for any other product
    ''' the result is False without a check.
    ''' </summary>
    Public Function DoesProductSupportTrialingOfFeature(ByVal Feature As eTrialableFeautures) As Boolean
        If IsAllarixBI() Then
            Select Case Feature
            Case eTrialableFeautures.eImportReport
                DoesProductSupportTrialingOfFeature = True
            Case eTrialableFeautures.eExportReport
                DoesProductSupportTrialingOfFeature = True
            Case eTrialableFeautures.eSchedulerCommand
                DoesProductSupportTrialingOfFeature = True
            Case Else
                Err.Raise(vbObjectError, "", "PROGRAM LOGIC ERROR : DoesProductSupportTrialingOfFeature : FeatureID = " & CInt(Feature))
            End Select
        ElseIf IsBICore() Then
            Select Case Feature
            Case eTrialableFeautures.eImportReport
                DoesProductSupportTrialingOfFeature = GIntegrator.FeatureSupport.TrialingOfImport
            Case eTrialableFeautures.eExportReport
                DoesProductSupportTrialingOfFeature = GIntegrator.FeatureSupport.TrialingOfExport
            Case eTrialableFeautures.eSchedulerCommand
                DoesProductSupportTrialingOfFeature = GIntegrator.FeatureSupport.TrialingOfScheduling
            Case Else
                Err.Raise(vbObjectError, "", "PROGRAM LOGIC ERROR : DoesProductSupportTrialingOfFeature : FeatureID = " & CInt(Feature))
            End Select
        Else
            DoesProductSupportTrialingOfFeature = False
        End If
    End Function

    Public Sub DestroyTrialFeatureTimeBomb(ByVal Feature As eTrialableFeautures)
        DestroyTimebomb(GetTrialableFeautureSuffix(Feature))
    End Sub

    Public Sub ExpireTrialFeature(ByVal Feature As eTrialableFeautures)
        DestroyTrialFeatureTimeBomb(Feature)
        ' The existing time bomb is removed before Timebomb is called with True as its fourth
        ' argument and -1 days. The cached results in HasTrialFeatureExpired and
        ' GetTrialableFeautureMenuSuffix are not cleared by this.
        Timebomb(eLicenseLevel.eTrial, False, GetTrialableFeautureSuffix(Feature), True, -1)
    End Sub

    Public Sub AssertFeatureExpired(ByVal Feature As eTrialableFeautures)
        If HasTrialFeatureExpired(Feature) Then
            ' The error is looked up by its key and raised with the feature's GLL label as its one
            ' substitution value.
            GLOB.AXLentAdmin.Errors("TRIAL_FEATURE_EXPIRED").RaiseMe(New Object() {GetTrialFeatureName(Feature)})
        End If
    End Sub

    Private Function GetTrialFeatureName(ByVal Feature As eTrialableFeautures) As String
        Select Case Feature
        Case eTrialableFeautures.eImportReport
            GetTrialFeatureName = GLL("ACT_IMPORT_REP")
        Case eTrialableFeautures.eExportReport
            GetTrialFeatureName = GLL("ACT_EXPORT_REP")
        Case eTrialableFeautures.eSchedulerCommand
            GetTrialFeatureName = GLL("ACT_SCHEDULE_REP")
        Case Else
            Err.Raise(vbObjectError, "", "PROGRAM LOGIC ERROR : GetTrialFeatureName : FeatureID = " & CInt(Feature))
        End Select
    End Function

    Public Function GetTrialableFeautureMenuSuffix(ByVal Feature As eTrialableFeautures)
        ' Same per-run cache as in HasTrialFeatureExpired, so the menu text is computed once per
        ' feature.
        Static colSuffixes As Collection
        If colSuffixes Is Nothing Then colSuffixes = New Collection
        Dim strSuffix As String
        If IsInCollection(colSuffixes, "F" & CInt(Feature)) Then
            strSuffix = CStr(colSuffixes.Item("F" & CInt(Feature)))
        Else

            If DoesProductSupportTrialingOfFeature(Feature) Then
                ' This branch tests IsAllaRixBIANDLimitedFreeLicenceMode directly, so for that
                ' product a suffix appears only in limited free mode.
                If IsAllaRixBIANDLimitedFreeLicenceMode() Then
                    If HasTrialFeatureExpired(Feature) Then
                        strSuffix = " " & GLL("TRIAL_FEATURE_EXPIRED")
                    Else
                        ' GetSafeTimeBombDays is called again here. For example, with 12 days left
                        ' the suffix is a space followed by the TRIAL_FEATURE_DAYS_REMAINING
                        ' label, with 12 filled into %1.
                        strSuffix = " " & GLL("TRIAL_FEATURE_DAYS_REMAINING", New Object() {GetSafeTimeBombDays(Feature)})
                    End If
                ElseIf IsBICore() Then
                    If Not GIntegrator.Licensing.FreeLicenseMode Then
                        strSuffix = ""
                    Else
                        If HasTrialFeatureExpired(Feature) Then
                            strSuffix = " " & GLL("TRIAL_FEATURE_EXPIRED")
                        Else
                            strSuffix = " " & GLL("TRIAL_FEATURE_DAYS_REMAINING", New Object() {GetSafeTimeBombDays(Feature)})
                        End If
                    End If
                Else
                    strSuffix = ""
                End If
            Else
                strSuffix = ""
            End If

            colSuffixes.Add(strSuffix, "F" & CInt(Feature))
        End If
        GetTrialableFeautureMenuSuffix = strSuffix
    End Function

End Module
