' Brings the metabase up to date by stepping it through a fixed chain of version-specific updates.
' Each step compares the stored version string exactly and, on a match, calls UpdateMetabase with
' its RES: key. Control splits once on the session's SolutionID: values 2 and 26 take one chain,
' and every other value takes a second chain that starts from older versions and adds per-product
' gates. GetMetabaseVersion is called again before every step, so a metabase can climb several
' versions in one call whenever an update leaves the version the next line tests. Product tests
' and the IsMetabase...Ready gates decide where that climb may stop.
Option Strict Off
Option Explicit On

Imports ADODB
Imports PLSerial.clsPLSerial
Imports BICore.PayDayBI.clsMainModule
Imports BICore.PLAudit.clsAudit
Imports ADOX
Imports PLDataProvider
Imports Newtonsoft.Json
Imports Telerik.WinControls.UI
Imports BICore.ProductLicensing
Imports ALBICore.FileManagement.DirectoryManagement
Partial Module modMain
    ''' <summary>
    ''' Holds no state of its own; it works only on the stored metabase version, read fresh on each
    ''' line, and on the SolutionID session value. A version that no line tests runs no update.
    ''' Repeated calls therefore carry on from wherever the last one stopped.
    ''' </summary>
    Public Sub UpgradeMetabaseForEXE()
        ' A failing step stops the routine and its error goes to the caller. Later lines are not
        ' evaluated, so no step runs past a failed one or on an unread version.
        On Error GoTo 0
        ' With Option Strict Off, the session value is compared to 2 and 26 by late binding. VB's
        ' Or does not short-circuit, so both comparisons run even when the first one matches.
        If GSesh("SolutionID") = 2 Or GSesh("SolutionID") = 26 Then
            ' Tests run from oldest version to newest, and that order matters. If the 6.0.0 test
            ' sat above this one, a metabase raised from 5.5.0 to 6.0.0 would not get its next
            ' step until a later call. Example: a metabase at 5.5.0 gets RES:10600; if that leaves
            ' it at 6.0.0, the next test applies RES:10602, and so on down the chain.
            If GetMetabaseVersion() = "5.5.0" Then UpdateMetabase("RES:10600", False, True, Nothing)
            If GetMetabaseVersion() = "6.0.0" Then UpdateMetabase("RES:10602", False, True, Nothing)
            ' This chain expects the exact string 6.0.2.T28 after the 6.0.0 step. A metabase
            ' reading plain 6.0.2 matches nothing in this branch and stays where it is.
            If GetMetabaseVersion() = "6.0.2.T28" Then UpdateMetabase("RES:10640", False, True, Nothing)
            If GetMetabaseVersion() = "6.4.0" Then UpdateMetabase("RES:10645", False, True, Nothing)
            If GetMetabaseVersion() = "6.4.5" Then UpdateMetabase("RES:10650", False, True, Nothing)

            If GetMetabaseVersion() = "6.5.0" Then UpdateMetabase("RES:10655", False, True, Nothing)
            If GetMetabaseVersion() = "6.5.5" Then UpdateMetabase("RES:10656", False, True, Nothing)
            If GetMetabaseVersion() = "6.5.6" Then UpdateMetabase("RES:10657", False, True, Nothing)
            If GetMetabaseVersion() = "6.5.7" Then UpdateMetabase("RES:10658", False, True, Nothing)
            If GetMetabaseVersion() = "6.5.8" Then UpdateMetabase("RES:10659", False, True, Nothing)
            If GetMetabaseVersion() = "6.5.9" Then UpdateMetabase("RES:16595", False, True, Nothing)
            If GetMetabaseVersion() = "6.5.9.5" Then UpdateMetabase("RES:16596", False, True, Nothing)
            If GetMetabaseVersion() = "6.5.9.6" Then UpdateMetabase("RES:10660", False, True, Nothing)

            If GetMetabaseVersion() = "6.6.0" Then UpdateMetabase("RES:10661", False, True, Nothing)
            If GetMetabaseVersion() = "6.6.1" Then UpdateMetabase("RES:10662", False, True, Nothing)
            If GetMetabaseVersion() = "6.6.2" Then UpdateMetabase("RES:10663", False, True, Nothing)
            If GetMetabaseVersion() = "6.6.3" Then UpdateMetabase("RES:10664", False, True, Nothing)
            If GetMetabaseVersion() = "6.6.4" Then UpdateMetabase("RES:10665", False, True, Nothing)
            If GetMetabaseVersion() = "6.6.5" Then UpdateMetabase("RES:10666", False, True, Nothing)
            If GetMetabaseVersion() = "6.6.6" Then UpdateMetabase("RES:10667", False, True, Nothing)
            If GetMetabaseVersion() = "6.6.7" Then UpdateMetabase("RES:10668", False, True, Nothing)
            If GetMetabaseVersion() = "6.6.8" Then UpdateMetabase("RES:10669", False, True, Nothing)
            If GetMetabaseVersion() = "6.6.9" Then UpdateMetabase("RES:10670", False, True, Nothing)
            ' The two Pastel 2009 products skip every 6.7.x step, so their metabase stops at
            ' 6.7.0; no later test in this branch matches that string.
            If Not (IsPastel2009BIProduct() Or IsPastelXpress2009BIProduct()) Then
                If GetMetabaseVersion() = "6.7.0" Then UpdateMetabase("RES:10671", False, True, Nothing)
                If GetMetabaseVersion() = "6.7.1" Then UpdateMetabase("RES:10672", False, True, Nothing)
                If GetMetabaseVersion() = "6.7.2" Then UpdateMetabase("RES:10673", False, True, Nothing)
                If GetMetabaseVersion() = "6.7.3" Then UpdateMetabase("RES:10674", False, True, Nothing)
                If GetMetabaseVersion() = "6.7.4" Then UpdateMetabase("RES:10675", False, True, Nothing)
                If GetMetabaseVersion() = "6.7.5" Then UpdateMetabase("RES:10676", False, True, Nothing)
                If GetMetabaseVersion() = "6.7.6" Then UpdateMetabase("RES:10677", False, True, Nothing)
                If GetMetabaseVersion() = "6.7.7" Then UpdateMetabase("RES:10678", False, True, Nothing)
                If GetMetabaseVersion() = "6.7.8" Then UpdateMetabase("RES:10679", False, True, Nothing)
                If GetMetabaseVersion() = "6.7.9" Then UpdateMetabase("RES:10680", False, True, Nothing)
            End If
            ' SolutionID 2 enters without the readiness check, while 26 needs IsMetabase680Ready
            ' to be true. Both sides are still evaluated, because Or does not short-circuit.
            If IsMetabase680Ready() Or GSesh("SolutionID") = 2 Then
                If GetMetabaseVersion() = "6.8.0" Then UpdateMetabase("RES:10681", False, True, Nothing)
                If GetMetabaseVersion() = "6.8.1" Then UpdateMetabase("RES:10682", False, True, Nothing)
                If GetMetabaseVersion() = "6.8.2" Then UpdateMetabase("RES:10683", False, True, Nothing)
                If GetMetabaseVersion() = "6.8.3" Then UpdateMetabase("RES:10684", False, True, Nothing)
                ' Each readiness gate guards the step that leaves one version. When a gate is
                ' false, the metabase stays at that version and the tests after it cannot match,
                ' so the climb ends there for this call. Example: at 6.8.4 with IsMetabase685Ready
                ' false, nothing further runs.
                If IsMetabase685Ready() Then
                    If GetMetabaseVersion() = "6.8.4" Then UpdateMetabase("RES:10685", False, True, Nothing)
                    If GetMetabaseVersion() = "6.8.5" Then UpdateMetabase("RES:10686", False, True, Nothing)
                    If GetMetabaseVersion() = "6.8.6" Then UpdateMetabase("RES:10687", False, True, Nothing)
                End If
                ' Every gate is called whether or not the version matches, because each If
                ' evaluates its gate before the version test inside it.
                If IsMetabase688Ready() Then
                    If GetMetabaseVersion() = "6.8.7" Then UpdateMetabase("RES:10688", False, True, Nothing)
                End If
                If IsMetabase689Ready() Then
                    If GetMetabaseVersion() = "6.8.8" Then UpdateMetabase("RES:10689", False, True, Nothing)
                End If
                If IsMetabase690Ready() Then
                    If GetMetabaseVersion() = "6.8.9" Then UpdateMetabase("RES:10690", False, True, Nothing)
                End If

                If IsMetabase691Ready() Then
                    If GetMetabaseVersion() = "6.9.0" Then UpdateMetabase("RES:10691", False, True, Nothing)
                End If
                If IsMetabase692Ready() Then
                    If GetMetabaseVersion() = "6.9.1" Then UpdateMetabase("RES:10692", False, True, Nothing)
                End If
                If IsMetabase693Ready() Then
                    If GetMetabaseVersion() = "6.9.2" Then UpdateMetabase("RES:10693", False, True, Nothing)
                End If
                If IsMetabase694Ready() Then
                    If GetMetabaseVersion() = "6.9.3" Then UpdateMetabase("RES:10694", False, True, Nothing)
                End If

            End If
        Else

            ' Other solutions start from 5.0.0. Here 5.0.1 takes the same RES:10600 key that 5.5.0
            ' takes in the SolutionID 2/26 chain, and 6.0.0 takes the same RES:10602.
            If GetMetabaseVersion() = "5.0.0" Then UpdateMetabase("RES:10501", False, True, Nothing)
            If GetMetabaseVersion() = "5.0.1" Then UpdateMetabase("RES:10600", False, True, Nothing)
            If GetMetabaseVersion() = "6.0.0" Then UpdateMetabase("RES:10602", False, True, Nothing)
            ' The 6.0.2 step runs only for the listed products. Any other product stays at 6.0.2,
            ' and since no later line tests that string, the routine ends with no further update.
            ' And and Or do not short-circuit here, so every product check runs on each call even
            ' when the version differs.
            If GetMetabaseVersion() = "6.0.2" And (IsBIEngine() Or IsEvdaviaSTD() Or IsEvdaviaSYP() Or IsEvdaviaACP() Or IsAllarixBI() Or IsBICore() Or _
               IsEvdaviaSBO() Or IsGoldmineBIProduct() Or IsSageBICProduct() Or IsPastel2009BIProduct() Or IsPastelXpress2009BIProduct() Or IsPastelPayrollBIProduct() Or _
               IsSybizVisionBIProduct() Or IsEvdaviaWGE() Or IsEvdaviaDCS() Or IsEvdaviaSIM() Or IsPastelV11BIProduct() Or IsPastelXpressV11BIProduct() Or ISEvolutionBICProduct()) Then UpdateMetabase("RES:10640", False, True, Nothing)
            If GetMetabaseVersion() = "6.4.0" Then UpdateMetabase("RES:10645", False, True, Nothing)
            If GetMetabaseVersion() = "6.4.5" Then UpdateMetabase("RES:10650", False, True, Nothing)

            If GetMetabaseVersion() = "6.5.0" Then UpdateMetabase("RES:10655", False, True, Nothing)
            If GetMetabaseVersion() = "6.5.5" Then UpdateMetabase("RES:10656", False, True, Nothing)
            If GetMetabaseVersion() = "6.5.6" Then UpdateMetabase("RES:10657", False, True, Nothing)
            If GetMetabaseVersion() = "6.5.7" Then UpdateMetabase("RES:10658", False, True, Nothing)
            If GetMetabaseVersion() = "6.5.8" Then UpdateMetabase("RES:10659", False, True, Nothing)
            If GetMetabaseVersion() = "6.5.9" Then UpdateMetabase("RES:16595", False, True, Nothing)
            If GetMetabaseVersion() = "6.5.9.5" Then UpdateMetabase("RES:16596", False, True, Nothing)
            If GetMetabaseVersion() = "6.5.9.6" Then UpdateMetabase("RES:10660", False, True, Nothing)

            If GetMetabaseVersion() = "6.6.0" Then UpdateMetabase("RES:10661", False, True, Nothing)
            If GetMetabaseVersion() = "6.6.1" Then UpdateMetabase("RES:10662", False, True, Nothing)
            If GetMetabaseVersion() = "6.6.2" Then UpdateMetabase("RES:10663", False, True, Nothing)
            If GetMetabaseVersion() = "6.6.3" Then UpdateMetabase("RES:10664", False, True, Nothing)
            If GetMetabaseVersion() = "6.6.4" Then UpdateMetabase("RES:10665", False, True, Nothing)
            If GetMetabaseVersion() = "6.6.5" Then UpdateMetabase("RES:10666", False, True, Nothing)
            If GetMetabaseVersion() = "6.6.6" Then UpdateMetabase("RES:10667", False, True, Nothing)
            If GetMetabaseVersion() = "6.6.7" Then UpdateMetabase("RES:10668", False, True, Nothing)
            If GetMetabaseVersion() = "6.6.8" Then UpdateMetabase("RES:10669", False, True, Nothing)
            If GetMetabaseVersion() = "6.6.9" Then UpdateMetabase("RES:10670", False, True, Nothing)
            ' As in the other branch, the two Pastel 2009 products stop at 6.7.0.
            If Not (IsPastel2009BIProduct() Or IsPastelXpress2009BIProduct()) Then
                If GetMetabaseVersion() = "6.7.0" Then UpdateMetabase("RES:10671", False, True, Nothing)
                If GetMetabaseVersion() = "6.7.1" Then UpdateMetabase("RES:10672", False, True, Nothing)
                ' A BI engine installation stops at 6.7.2. This block and the next one skip every
                ' step from 6.7.2 on, including the 6.8.x and 6.9.x steps nested further down.
                If Not IsBIEngine() Then
                    If GetMetabaseVersion() = "6.7.2" Then UpdateMetabase("RES:10673", False, True, Nothing)
                End If
                If Not IsBIEngine() Then
                    If GetMetabaseVersion() = "6.7.3" Then UpdateMetabase("RES:10674", False, True, Nothing)
                    If GetMetabaseVersion() = "6.7.4" Then UpdateMetabase("RES:10675", False, True, Nothing)
                    If GetMetabaseVersion() = "6.7.5" Then UpdateMetabase("RES:10676", False, True, Nothing)
                    If GetMetabaseVersion() = "6.7.6" Then UpdateMetabase("RES:10677", False, True, Nothing)
                    If GetMetabaseVersion() = "6.7.7" Then UpdateMetabase("RES:10678", False, True, Nothing)
                    If GetMetabaseVersion() = "6.7.8" Then UpdateMetabase("RES:10679", False, True, Nothing)
                    If GetMetabaseVersion() = "6.7.9" Then UpdateMetabase("RES:10680", False, True, Nothing)
                    ' Unlike the SolutionID 2/26 chain, this gate wraps only the steps up to
                    ' 6.8.6, while the 6.8.7 and later tests sit outside it. A metabase below
                    ' 6.8.0 still cannot reach those later tests without this gate being true. One
                    ' already at 6.8.7 or later is not held back by it.
                    If IsMetabase680Ready() Then
                        If GetMetabaseVersion() = "6.8.0" Then UpdateMetabase("RES:10681", False, True, Nothing)
                        If GetMetabaseVersion() = "6.8.1" Then UpdateMetabase("RES:10682", False, True, Nothing)
                        If GetMetabaseVersion() = "6.8.2" Then UpdateMetabase("RES:10683", False, True, Nothing)
                        If GetMetabaseVersion() = "6.8.3" Then UpdateMetabase("RES:10684", False, True, Nothing)
                        If IsMetabase685Ready() Then
                            If GetMetabaseVersion() = "6.8.4" Then UpdateMetabase("RES:10685", False, True, Nothing)
                            If GetMetabaseVersion() = "6.8.5" Then UpdateMetabase("RES:10686", False, True, Nothing)
                            If GetMetabaseVersion() = "6.8.6" Then UpdateMetabase("RES:10687", False, True, Nothing)
                        End If

                    End If
                    ' From here on, each step has its own gate and no enclosing one beyond the
                    ' product checks, so the stop-where-a-gate-is-false rule applies one version
                    ' at a time.
                    If IsMetabase688Ready() Then
                        If GetMetabaseVersion() = "6.8.7" Then UpdateMetabase("RES:10688", False, True, Nothing)
                    End If
                    If IsMetabase689Ready() Then
                        If GetMetabaseVersion() = "6.8.8" Then UpdateMetabase("RES:10689", False, True, Nothing)
                    End If
                    If IsMetabase690Ready() Then
                        If GetMetabaseVersion() = "6.8.9" Then UpdateMetabase("RES:10690", False, True, Nothing)
                    End If
                    If IsMetabase691Ready() Then
                        If GetMetabaseVersion() = "6.9.0" Then UpdateMetabase("RES:10691", False, True, Nothing)
                    End If
                    If IsMetabase692Ready() Then
                        If GetMetabaseVersion() = "6.9.1" Then UpdateMetabase("RES:10692", False, True, Nothing)
                    End If
                    If IsMetabase693Ready() Then
                        If GetMetabaseVersion() = "6.9.2" Then UpdateMetabase("RES:10693", False, True, Nothing)
                    End If
                    ' 6.9.3 is the last version either chain tests. Once the metabase has moved
                    ' past it, or holds any string not listed in its branch, the routine runs no
                    ' update.
                    If IsMetabase694Ready() Then
                        If GetMetabaseVersion() = "6.9.3" Then UpdateMetabase("RES:10694", False, True, Nothing)
                    End If
                End If
            End If
        End If
    End Sub

End Module
