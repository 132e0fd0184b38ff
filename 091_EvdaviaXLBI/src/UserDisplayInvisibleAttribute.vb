''' <summary>
''' Empty marker attribute; applying it carries no data beyond its presence.
''' </summary>
Public Class UserDisplayInvisibleAttribute
    Inherits Attribute
End Class
