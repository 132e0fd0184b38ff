''' <summary>
''' Inherits MarshalByRefObject so other application domains reach it by reference.
''' </summary>
<Serializable()> _
Public Class Intenationalization
    Inherits MarshalByRefObject
    Private mobjParent As Integrator
    Public Property Parent() As Integrator
        Get
            Return mobjParent
        End Get
        Set(ByVal value As Integrator)
            mobjParent = value
        End Set
    End Property

    ''' <summary>
    ''' Ejecuta proceso para generar archivos de idioma de forma manual
    ''' </summary>
    ''' <remarks>En esta Funcion no se genera el resource, el cual ya se encuwntra genrado en el ejcutable</remarks>
    Public Sub GenerateResourceFiles(ByVal Language As String)
        ' Parent must be set first; a missing parent or launcher throws NullReferenceException.
        Parent.Launcher.DumpResources(Language)
    End Sub
    ''' <summary>
    ''' Ejecuta proceso para generar archivos de idioma de forma manual
    ''' </summary>
    ''' <remarks>En esta Funcion no se genera el resource, el cual ya se encuwntra genrado en el ejcutable</remarks>
    Public Sub GenerateResource()
        ' Same call with an empty language string.
        Parent.Launcher.DumpResources("")
    End Sub


End Class
