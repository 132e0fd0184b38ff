Namespace RegisterAssemblies

    ' The main form: the Startup event ends the program before it is shown.
    Public Class Form1
        Inherits System.Windows.Forms.Form

        Public Sub New()
            Me.Text = "RegisterAssemblies"
        End Sub

    End Class

End Namespace
