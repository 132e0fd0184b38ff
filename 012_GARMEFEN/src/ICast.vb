''' <summary>
''' Logical Methods That Do Casting to Base Classes
''' </summary>
Friend Class ICast
    ''' <summary>
    ''' Returns the same reference it receives, now typed as IBrowsable; nothing is converted or
    ''' copied.
    ''' </summary>
    Function CastXBrowsable(ByRef OBrowsable As IBrowsable) As IBrowsable
        CastXBrowsable = OBrowsable
    End Function
    ''' <summary>
    ''' Same pattern as CastXBrowsable, with the result typed as CRptEntity.
    ''' </summary>
    Function CastXRptEntity(ByRef OBrowsable As CRptEntity) As CRptEntity
        CastXRptEntity = OBrowsable
    End Function
    Function CastXReport(ByRef OBrowsable As CReport) As CReport
        CastXReport = OBrowsable
    End Function
    Function CastXContainer(ByRef OBrowsable As CContainer) As CContainer
        CastXContainer = OBrowsable
    End Function
    Function CastXConnection(ByRef OBrowsable As CCon) As CCon
        CastXConnection = OBrowsable
    End Function
End Class
