Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic

''' <summary>
''' Turns launch switches in a command-line string into settings held by the shared GSesh session,
''' the goShellInfo window settings and a few global variables. SetCommandLineGlobals first looks at
''' how the line ends: if it names a file with one of three extensions, nothing is parsed. Otherwise
''' ParseCommandLine splits the line on "-" into a two-row array of switch letter and value, and one
''' loop sends each switch to its target. Several digit switches store to different keys depending
''' on the IsVIPBIProduct, IsBICore and similar checks. Switches are applied in command-line order,
''' so a later switch that sets the same key wins.
''' </summary>
Module modMain

    ''' <summary>
    ''' Must be assigned before SetCommandLineGlobals runs, because the loop reads and writes it
    ''' through its string-keyed default indexer.
    ''' </summary>
    Public GSesh As CSession

    Public Sub SetCommandLineGlobals(CmdLine As String)

        Dim i As Integer
        ' Declared as Object so that, with Option Strict Off, the two-dimensional result of
        ' ParseCommandLine can be indexed late-bound.
        Dim strCmdLineParts As Object
        Dim strTemp As String
        Dim strTemp3 As String

        ' Skips all parsing when the trimmed line ends in ".PR" plus one or two digits, ".PUP" or
        ' ".ALR", with or without a closing quote; for example "c:\r\sales.pr12" gives Right 5 =
        ' ".PR12", which matches ".PR##". Like's "#" matches exactly one digit, and UCase makes
        ' the test case-insensitive.
        If UCase(Right(Trim(CmdLine), 4)) Like ".PR#" Or UCase(Right(Trim(CmdLine), 5)) Like ".PR#""" Or UCase(Right(Trim(CmdLine), 5)) Like ".PR##" Or UCase(Right(Trim(CmdLine), 6)) Like ".PR##""" Then
            'do nothing
        ElseIf UCase(Right(Trim(CmdLine), 4)) = ".PUP" Or UCase(Right(Trim(CmdLine), 5)) = ".PUP""" Then
            'do nothing
        ElseIf UCase(Right(Trim(CmdLine), 4)) = ".ALR" Or UCase(Right(Trim(CmdLine), 5)) = ".ALR""" Then
            'do nothing
        Else
            ' Because "-" is the separator, values carry any literal hyphen as "[__]", which the
            ' branches below turn back into "-".
            strCmdLineParts = ParseCommandLine(CmdLine, "-")

            ' A Nothing result, meaning no usable switches, leaves every setting untouched.
            If Not IsNothing(strCmdLineParts) Then

                ' Each column of the array is one switch: row 1 holds its letter or digit and row
                ' 2 its value.
                For i = LBound(strCmdLineParts, 2) To UBound(strCmdLineParts, 2)
                    If strCmdLineParts(1, i) = "H" Then
                        ' CInt throws on a non-numeric or out-of-range value, and nothing here
                        ' catches it, so the error reaches the caller.
                        goShellInfo.HWND_Parent = CType(CInt(strCmdLineParts(2, i)), IntPtr)
                    End If
                    If strCmdLineParts(1, i) = "T" Then
                        goShellInfo.UI_Top = CInt(strCmdLineParts(2, i))
                    End If
                    If strCmdLineParts(1, i) = "L" Then
                        goShellInfo.UI_Left = CInt(strCmdLineParts(2, i))
                    End If
                    If strCmdLineParts(1, i) = "D" Then
                        ' Only the presence of "D" matters; its value is ignored.
                        Tracing = True
                    End If
                    If strCmdLineParts(1, i) = "A" Then
                        glngParentAppTaskID = CInt(strCmdLineParts(2, i))
                    End If
                    If strCmdLineParts(1, i) = "X" Then
                        GSesh("RenderScreen") = True
                    End If
                    ' Takes effect only if no ExternalDataFile has been set in the session by the
                    ' time this switch is reached; VB's And evaluates both sides.
                    If strCmdLineParts(1, i) = "C" And GSesh("ExternalDataFile") = "" Then
                        GSesh("RenderActiveCell") = True
                    End If
                    If strCmdLineParts(1, i) = "N" Then
                        GSesh("OutputRangeName") = strCmdLineParts(2, i)
                    End If
                    If strCmdLineParts(1, i) = "M" Then
                        ' The row mask is kept in three places, the global, the session key and
                        ' RowMaskStackString slot 0, and switch "9" fills the same three outside
                        ' the two Evolution product checks.
                        gstrRowMasks = Replace(strCmdLineParts(2, i), "[__]", "-")
                        GSesh("@ROWMASK@") = gstrRowMasks
                        RowMaskStackString(0, gstrRowMasks)
                    End If
                    If strCmdLineParts(1, i) = "O" Then
                        GSesh("OutputSheetName") = strCmdLineParts(2, i)
                    End If
                    If strCmdLineParts(1, i) = "Q" Then
                        GSesh("DataOutViaQueryTable") = True
                    End If

                    'PARAMETERS
                    If strCmdLineParts(1, i) = "P" Then
                        gstrParameters = strCmdLineParts(2, i)
                        ParamStackString(0, gstrParameters)
                    End If

                    If strCmdLineParts(1, i) = "U" Then
                        GSesh("PastelDDFPath") = Replace(strCmdLineParts(2, i), "[__]", "-")
                    End If
                    If strCmdLineParts(1, i) = "V" Then
                        GSesh("PastelDatabase") = CStr(strCmdLineParts(2, i))
                    End If

                    If strCmdLineParts(1, i) = "W" Then
                        If IsVIPBIProduct() Then
                            GSesh("@VIP_DATA_PATH@") = Replace(strCmdLineParts(2, i), "[__]", "-")
                        Else
                            GSesh("PastelCompanyPath") = Replace(strCmdLineParts(2, i), "[__]", "-")
                        End If
                    End If

                    ' The value's prefix selects the mode: for example "WSEP=Sales" passes the
                    ' "WSEP=" test, Mid from position 6 gives "Sales", and both working-set flags
                    ' become True. A value without a prefix is taken as the server name. "WS="
                    ' cannot match "WSE=..." because its third character differs.
                    If strCmdLineParts(1, i) = "1" Then
                        strTemp = Replace(strCmdLineParts(2, i), "[__]", "-")
                        If Left(strTemp, 3) = "WS=" Then
                            strTemp = Mid(strTemp, 4)
                            GSesh("@WORKINGSET_ETL@") = False
                            GSesh("@WORKINGSET_USE_PRIOR_DB@") = False
                            GSesh("@WORKINGSET@") = strTemp
                        ElseIf Left(strTemp, 4) = "WSE=" Then
                            strTemp = Mid(strTemp, 5)
                            GSesh("@WORKINGSET_ETL@") = True
                            GSesh("@WORKINGSET_USE_PRIOR_DB@") = False
                            GSesh("@WORKINGSET@") = strTemp
                        ElseIf Left(strTemp, 5) = "WSEP=" Then
                            strTemp = Mid(strTemp, 6)
                            GSesh("@WORKINGSET_ETL@") = True
                            GSesh("@WORKINGSET_USE_PRIOR_DB@") = True
                            GSesh("@WORKINGSET@") = strTemp
                        Else
                            GSesh("@AUTO_CONN_SERVER@") = Replace(strCmdLineParts(2, i), "[__]", "-")
                        End If
                    End If

                    If strCmdLineParts(1, i) = "2" Then
                        GSesh("@AUTO_CONN_CATALOG@") = Replace(strCmdLineParts(2, i), "[__]", "-")
                    End If

                    If strCmdLineParts(1, i) = "3" Then
                        GSesh("@AUTO_CONN_USER@") = Replace(strCmdLineParts(2, i), "[__]", "-")
                    End If

                    If strCmdLineParts(1, i) = "4" Then
                        GSesh("@AUTO_CONN_PASSWORD@") = Replace(strCmdLineParts(2, i), "[__]", "-")
                    End If

                    If strCmdLineParts(1, i) = "5" Then
                        ' Switch "5" is the scrambled form of "4": the value is unscrambled in
                        ' place before the hyphen marker is restored, and both fill the same
                        ' password key.
                        strCmdLineParts(2, i) = Unscramble(strCmdLineParts(2, i), "~@p$a*s")
                        GSesh("@AUTO_CONN_PASSWORD@") = Replace(strCmdLineParts(2, i), "[__]", "-")
                    End If

                    If strCmdLineParts(1, i) = "6" Then
                        If IsVIPBIProduct() Then
                            GSesh("@VIP_COMPANY_NUMBER@") = Replace(strCmdLineParts(2, i), "[__]", "-")
                        Else
                            GSesh("@EVOCOMMON_SERVER@") = Replace(strCmdLineParts(2, i), "[__]", "-")
                        End If
                    End If

                    If strCmdLineParts(1, i) = "7" Then
                        If IsBICore() Then
                            strTemp3 = Replace(strCmdLineParts(2, i), "[__]", "-")
                            GSesh("@USER_ACCESS_LEVEL_ID@") = strTemp3
                            ' The "<=" string test is True only for an empty value, so an empty or
                            ' non-numeric value ("abc") becomes 0 and "3" becomes the integer 3.
                            If GSesh("@USER_ACCESS_LEVEL_ID@") <= "" Or Not IsNumeric(GSesh("@USER_ACCESS_LEVEL_ID@")) Then
                                GSesh("@USER_ACCESS_LEVEL_ID@") = 0
                            Else
                                GSesh("@USER_ACCESS_LEVEL_ID@") = CInt(GSesh("@USER_ACCESS_LEVEL_ID@"))
                            End If
                        ElseIf IsVIPBIProduct() Then
                            GSesh("@LAUNCH_PASSWORD@") = Replace(strCmdLineParts(2, i), "[__]", "-")
                        Else
                            GSesh("@EVOCOMMON_CATALOG@") = Replace(strCmdLineParts(2, i), "[__]", "-")
                        End If
                    End If

                    If strCmdLineParts(1, i) = "8" Then
                        ' Any one of the three checks makes the value a report maintenance level;
                        ' otherwise it fills a different key.
                        If IsVIPBIProduct() Or IsEvdaviaWGE() Or IsBICore() Then
                            GSesh("@REPORT_MAINT_LEVEL@") = Replace(strCmdLineParts(2, i), "[__]", "-")
                        Else
                            GSesh("@EVOCOMMON_USER@") = Replace(strCmdLineParts(2, i), "[__]", "-")
                        End If
                    End If

                    If strCmdLineParts(1, i) = "9" Then
                        If ISEvolutionBICProduct() Or IsEvolutionPayrollBICProduct() Then
                            GSesh("@EVOCOMMON_PASSWORD@") = Replace(strCmdLineParts(2, i), "[__]", "-")
                        Else
                            gstrRowMasks = Replace(strCmdLineParts(2, i), "[__]", "-")
                            GSesh("@ROWMASK@") = gstrRowMasks
                            RowMaskStackString(0, gstrRowMasks)
                        End If
                    End If
                    If strCmdLineParts(1, i) = "0" Then
                        If IsVIPBIProduct() Then
                            GSesh("VIPRegisteredCompanyName") = Replace(strCmdLineParts(2, i), "[__]", "-")
                        Else
                            ' Outside IsVIPBIProduct, "0" carries the same password key as "9"
                            ' does under the two Evolution product checks, but in scrambled form.
                            strCmdLineParts(2, i) = Unscramble(strCmdLineParts(2, i), "~@p$a*s")
                            GSesh("@EVOCOMMON_PASSWORD@") = Replace(strCmdLineParts(2, i), "[__]", "-")
                        End If
                    End If

                    If strCmdLineParts(1, i) = "J" Then
                        strTemp = Replace(strCmdLineParts(2, i), "[__]", "-")
                        ' The tenant value is handed to ParseIntegrationVariablesTenant after its
                        ' hyphens are restored.
                        strTemp = ParseIntegrationVariablesTenant(strTemp)
                    End If
                    If strCmdLineParts(1, i) = "I" Then
                        GSesh("@LOGON_USER@") = Replace(strCmdLineParts(2, i), "[__]", "-")
                    End If
                    If strCmdLineParts(1, i) = "Y" Then
                        GSesh("@LOGON_PASSWORD@") = Replace(strCmdLineParts(2, i), "[__]", "-")
                    End If
                    If strCmdLineParts(1, i) = "E" Then
                        ' "E" is the scrambled form of "Y"; whichever of the two comes later on
                        ' the line sets the logon password.
                        strCmdLineParts(2, i) = Unscramble(strCmdLineParts(2, i), "~@p$a*s")
                        GSesh("@LOGON_PASSWORD@") = Replace(strCmdLineParts(2, i), "[__]", "-")
                    End If

                Next i

            End If

        End If


    End Sub

End Module
