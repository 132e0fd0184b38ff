' Decides whether a report, given by ID, counts as a free or a paid-for SDK report by looking up
' its report code through GetReportCode.
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports PLLIB
Imports ADOR

Module modApplication

    Public Function mfunIsFreeSDKReport(ByVal ID As Integer) As Boolean

        Dim arrFreeSDKReports()

        ' Semicolon-separated list of free report codes; it holds one code, so Split yields a
        ' one-element array.
        Dim reportCode As String = "P9-FI06-2-0"
        arrFreeSDKReports = Split(reportCode, ";")

        mfunIsFreeSDKReport = IsIn(arrFreeSDKReports, GetReportCode(ID))


    End Function

    Public Function mfunIsPaidForSDKReport(ByVal ID As Integer) As Boolean

        Dim objPLStartup As Object

        ' Outside the product checked here, every report counts as not paid for. Inside it, each
        ' of the two listed codes is tested through its own check on the registration object, and
        ' any other code returns False.
        If IsPastelXpressV11BIProduct() Then
            objPLStartup = GetPastelRegCheckObject(True)
            Select Case GetReportCode(ID)
                Case "P10-FI01-2-2XS"
                    mfunIsPaidForSDKReport = objPLStartup.CheckStartupManagementPack()

                Case "P10-FI01-2-2X"
                    mfunIsPaidForSDKReport = objPLStartup.CheckXpressManagementPack()

                Case Else
                    mfunIsPaidForSDKReport = False
            End Select
            objPLStartup = Nothing
        Else

            mfunIsPaidForSDKReport = False
        End If
    End Function

End Module
