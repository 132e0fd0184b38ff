' Licensing reads and writes are routed either to the ERP database through GIntegrator or to the
' local GData connection. The ERP route is used only when IsBICore is true and the licensing
' settings ask for centralised licensing; every other case goes to GData. The four alias functions
' return the display words used for the registered company name and for serialisation. Each starts
' from a fixed English default and uses the GIntegrator.Licensing value instead only under BICore
' when GIntegrator is set.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Microsoft.Win32

Module modLicensing

    Public Function GetLicensingValue(ByVal SQL As String) As Object

        If IsBICore() Then
            ' The data routing functions read GIntegrator.Licensing without a Nothing check,
            ' unlike the alias functions below, so GIntegrator must be set whenever IsBICore is
            ' true.
            If GIntegrator.Licensing.UseERPDatabaseToCentrliseLicensing = True Then
                ' Single-value reads pass False for the explicit-transaction flag; only
                ' LicensingExecTransaction forwards a caller's choice.
                GetLicensingValue = GIntegrator.AccessERPDatabase(SQL, CIntegrator.DBAccessFunctionType.eGetDataValue, False)
            Else
                GetLicensingValue = GData.GetDataValue(SQL)
            End If

        Else
            GetLicensingValue = GData.GetDataValue(SQL)
        End If

    End Function

    Public Function GetLicensingDataArray(ByVal SQL As String) As Object

        If IsBICore() Then
            If GIntegrator.Licensing.UseERPDatabaseToCentrliseLicensing = True Then
                GetLicensingDataArray = GIntegrator.AccessERPDatabase(SQL, CIntegrator.DBAccessFunctionType.eGetDataArray, False)
            Else
                GetLicensingDataArray = GData.GetDataArray(SQL)
            End If

        Else
            GetLicensingDataArray = GData.GetDataArray(SQL)
        End If

    End Function

    Public Sub LicensingExecTransaction(ByVal strSQL As String, Optional ByVal ExplicitTransaction As Boolean = False)

        If IsBICore() Then
            If GIntegrator.Licensing.UseERPDatabaseToCentrliseLicensing = True Then
                ' The caller's ExplicitTransaction flag is forwarded, so the integrator decides
                ' how to wrap the statement on the ERP side.
                GIntegrator.AccessERPDatabase(strSQL, CIntegrator.DBAccessFunctionType.eExceTransaction, ExplicitTransaction)
            Else
                ' With ExplicitTransaction, the statement runs on GData.Connection between
                ' BeginTrans and CommitTrans; otherwise GData.ExecTransaction handles it.
                If ExplicitTransaction Then
                    GData.Connection.BeginTrans()
                    GData.Connection.Execute(strSQL)
                    GData.Connection.CommitTrans()
                Else
                    GData.ExecTransaction(strSQL)
                End If
            End If

        Else
            If ExplicitTransaction Then
                GData.Connection.BeginTrans()
                GData.Connection.Execute(strSQL)
                GData.Connection.CommitTrans()
            Else
                GData.ExecTransaction(strSQL)
            End If
        End If

    End Sub

    Function GetRegisteredCompanyNameAlias() As String

        ' The default is kept when not running under BICore or when no integrator is set.
        GetRegisteredCompanyNameAlias = "Name"

        If IsBICore() Then
            If Not GIntegrator Is Nothing Then
                GetRegisteredCompanyNameAlias = GIntegrator.Licensing.EvdaviaLicensingCompanyNameAlias
            End If
        End If


    End Function

    Function GetSeialisationPastTenseVerbAlias() As String

        GetSeialisationPastTenseVerbAlias = "serialized"

        If IsBICore() Then
            If Not GIntegrator Is Nothing Then
                GetSeialisationPastTenseVerbAlias = GIntegrator.Licensing.EvdaviaLicensingVerbPastTenseAlias
            End If
        End If

    End Function

    Function GetSeialisationPresentTenseVerbAlias() As String

        GetSeialisationPresentTenseVerbAlias = "serialize"

        If IsBICore() Then
            If Not GIntegrator Is Nothing Then
                GetSeialisationPresentTenseVerbAlias = GIntegrator.Licensing.EvdaviaLicensingVerbPresentTenseAlias
            End If
        End If

    End Function


    Function GetSeialisationProcessAlias() As String

        GetSeialisationProcessAlias = "serialization"

        If IsBICore() Then
            If Not GIntegrator Is Nothing Then
                GetSeialisationProcessAlias = GIntegrator.Licensing.EvdaviaLicensingProcessAlias
            End If
        End If

    End Function

End Module
