''' <summary>
''' A simple exception class for calling an application end from
''' any arbitary place.
''' </summary>
''' <remarks></remarks>
Class ForceExitException
    Inherits System.ApplicationException

    Sub New()
        ' The fixed HResult lets a handler recognise this exception by code as well as by
        ' type.
        HResult = -1147121405
    End Sub

End Class
