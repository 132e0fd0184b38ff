' Copies the workbook's SV_ defined names into the host application's session variables. The
' working-set names are read first, and a non-empty working set writes @WORKINGSET@ and
' @WORKINGSET_ETL@ before the loop runs. The loop then turns each SV_ name into a session key by
' prefix, strips formula quoting from its value and stores it.
Option Explicit On

Module modAddinGeneral

    Sub SetSessionVariables(ByRef oApp As Object, ByRef TheBook As Object, Optional ForceUseAdapterSVD As Boolean = False)

        'PURPOSE: To read in the SV_ names of the workbook and put them into the calling App's Session Variable container
        Dim oname As Object, sname As String, wSet As String, rSetA As String, rSetE As String

        If DoesNameExist("SV_WORKINGSET", TheBook, False) Then
            wSet = "" & TheBook.Names("SV_WORKINGSET").Value
            wSet = NamedRangeToString(wSet)
        End If

        Dim UseAccountsETL As Boolean
        If DoesNameExist("SV_WORKINGSET_ETL", TheBook, False) Then
            rSetE = "" & TheBook.Names("SV_WORKINGSET_ETL").Value
            rSetE = NamedRangeToString(rSetE)
            ' CBool accepts text such as "True" or "1" but raises an error on text it cannot
            ' convert.
            UseAccountsETL = CBool(rSetE)
        End If

        If wSet > "" Then
            ' Passing True for ForceUseAdapterSVD forces this flag to True even when
            ' SV_WORKINGSET_ETL is absent or false.
            oApp.SessionVariable("@WORKINGSET_ETL@") = (UseAccountsETL Or ForceUseAdapterSVD)
            oApp.SessionVariable("@WORKINGSET@") = wSet
        End If

        For Each oname In TheBook.Names
            If oname.Name Like "SV_*" Then
                'Remember to drop the SV_ before putting into session variable

                sname = oname.Name

                ' Branch order matters because the first match wins, so the listed SV_ENCPT_ names
                ' must be tested before the general SV_ENCPT* pattern. For example, SV_ENCPT_VIP1
                ' becomes ~@VIP1@, while SV_ENCPT_ABC becomes ~ABC.
                If sname Like "SV_PAS_*" Then
                    sname = Replace(sname, "SV_PAS_", "")

                ElseIf sname Like "SV_ENCPT_AUTO_CONN*" Or sname Like "SV_ENCPT_EVOCOMMON*" Or
                    sname Like "SV_ENCPT_VIP*" Or sname = "SV_ENCPT_USER_ACCESS_LEVEL_ID" Or
                    sname = "SV_ENCPT_REPORT_MAINT_LEVEL" Then

                    sname = Replace(sname, "SV_ENCPT_", "")
                    sname = "~@" & sname & "@"

                ElseIf sname Like "SV_ENCPT*" Then
                    sname = Replace(sname, "SV_ENCPT_", "")
                    sname = "~" & sname

                ElseIf sname Like "SV_AUTO_CONN*" Or sname Like "SV_EVOCOMMON*" Or
                                sname Like "SV_WORKINGSET*" Then

                    ' SV_WORKINGSET and SV_WORKINGSET_ETL also land here, but do not overwrite
                    ' the variables set above when a working set was read.
                    sname = Replace(sname, "SV_", "")
                    sname = "@" & sname & "@"

                ElseIf sname Like "SV_TENANT_CODE*" Or sname Like "SV_REPOSCODE*" Or sname Like "SV_DBTYPE*" Then
                    sname = Replace(sname, "SV_", "")
                    sname = "@" & sname & "@"

                ElseIf sname Like "SV_ENCPT_*" Then
                    sname = Replace(sname, "SV_ENCPT_", "~")

                Else
                    ' Any other name only loses its prefix, so SV_FOO is stored as FOO.
                    sname = Replace(sname, "SV_", "")

                End If

                rSetA = oname.Value
                ' A text constant such as ="ABC" loses its leading =" and its final quote, which
                ' leaves ABC.
                If Left(rSetA, 2) = "=""" Then
                    rSetA = Mid(rSetA, 3)
                    rSetA = Left(rSetA, Len(rSetA) - 1)
                End If
                If Not (wSet > "" And (oname.Name = "SV_WORKINGSET" Or oname.Name = "SV_WORKINGSET_ETL")) Then
                    oApp.SessionVariable(sname) = rSetA
                End If

            End If

        Next

    End Sub


End Module
