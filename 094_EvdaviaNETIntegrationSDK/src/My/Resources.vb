' The SDK's string resources.
Namespace My.Resources
    Friend Module Resources
        ''' <summary>
        ''' {0} is the entity name, {1} the error; the text is unescaped before use.
        ''' </summary>
        Friend ReadOnly Property ExceptionCreatingDBEntities() As String
            Get
                Return "An error occurred while creating the database entity {0} in the integrated database.\r\n\r\n{1}"
            End Get
        End Property
    End Module
End Namespace
