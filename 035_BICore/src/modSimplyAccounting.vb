' Each function tells whether a particular integration is licensed by comparing
' GIntegrator.Licensing.IntegrationKey with its own fixed key. Each returns False outside BICore.
Imports System

Module modSimplyAccounting

    Public Function IsSimplyAccounting() As Boolean

        IsSimplyAccounting = False

        If IsBICore() Then
            ' GIntegrator is used without a Nothing check, so it must be set whenever IsBICore is
            ' true.
            IsSimplyAccounting = (GIntegrator.Licensing.IntegrationKey = "5c5db6ec-033c-493c-b9ae-ba6f69d68be8")
        End If

    End Function

    Public Function IsSageMAS90() As Boolean

        IsSageMAS90 = False

        If IsBICore() Then
            IsSageMAS90 = (GIntegrator.Licensing.IntegrationKey = "0486216b-3a49-498c-bb21-af1ec9040917")
        End If

    End Function

    Public Function IsSageMAS500() As Boolean

        IsSageMAS500 = False

        If IsBICore() Then
            IsSageMAS500 = (GIntegrator.Licensing.IntegrationKey = "f0490fc1-8a05-460e-af1f-1181bbeb11c8")
        End If

    End Function

End Module
