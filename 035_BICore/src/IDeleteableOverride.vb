''' <summary>
''' An object that decides for itself whether it may be deleted.
''' </summary>
Friend Interface _IDeleteableOverride
    ReadOnly Property AllowDelete As Boolean
End Interface

''' <summary>
''' AllowDelete has no return statement, so it always yields False.
''' </summary>
Friend Class IDeleteableOverride
    Implements _IDeleteableOverride
    ReadOnly Property AllowDelete As Boolean Implements _IDeleteableOverride.AllowDelete
        Get
        End Get
    End Property
End Class
