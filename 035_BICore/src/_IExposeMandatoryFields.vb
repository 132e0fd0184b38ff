''' <summary>
''' Friend, so only types in this assembly can implement it.
''' </summary>
Friend Interface _IExposeMandatoryFields
    Sub CustomMandatoryAssertions()
End Interface
