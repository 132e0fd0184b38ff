''' <summary>
''' Exposes mandatory fields and whether a custom assertion routine should run.
''' </summary>
Friend Interface _IExposeMandatoryFields
    ReadOnly Property MandatoryFields() As Object
    ReadOnly Property UsesCustomMandatoryAssertions() As Boolean
    Sub CustomMandatoryAssertions()
End Interface
