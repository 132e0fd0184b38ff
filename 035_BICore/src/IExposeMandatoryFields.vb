''' <summary>
''' Implements _IExposeMandatoryFields with empty members: MandatoryFields yields Nothing,
''' UsesCustomMandatoryAssertions yields False, and CustomMandatoryAssertions returns without
''' acting.
''' </summary>
Friend Class IExposeMandatoryFields
    Implements _IExposeMandatoryFields
    ReadOnly Property MandatoryFields() As Object Implements _IExposeMandatoryFields.MandatoryFields
        Get
        End Get
    End Property
    ReadOnly Property UsesCustomMandatoryAssertions() As Boolean Implements _IExposeMandatoryFields.UsesCustomMandatoryAssertions
        Get
        End Get
    End Property
    Sub CustomMandatoryAssertions() Implements _IExposeMandatoryFields.CustomMandatoryAssertions
    End Sub
End Class
