Public Class MyModules

    ''' <summary>
    ''' The details...
    ''' </summary>
    ''' <value>The one item is Custom, the class that holds the procedures</value>
    ''' <returns>A list of add in modules</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property List()
        Get
            ' Split returns a zero-based array. Item i here must describe the same module as
            ' item i of ListDescs, so both lists must keep the same length and order.
            List = Split("Custom", ";")
        End Get
    End Property

    ''' <summary>
    ''' The add in descriptions are to be loaded in the same order as the Modules.List property
    ''' </summary>
    ''' <value></value>
    ''' <returns>A list of add in descriptions</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ListDescs()
        Get
            ' Keep this in step with List. Adding or reordering a module in one list without
            ' the other mismatches names and descriptions.
            ListDescs = Split("Custom Add-ins", ";")
        End Get
    End Property

End Class
