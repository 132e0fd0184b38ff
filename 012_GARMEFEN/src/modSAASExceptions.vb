''' <summary>
''' Defines an exception for when no current price can be found, with a default or a custom message.
''' </summary>
Module modSAASExceptions
    Public Class CSAASNoCurrentPriceAvailableException
        Inherits Exception

        Public Sub New()
            MyBase.New("Could not locate a current price")
        End Sub

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

    End Class
End Module
