Partial Public Class TestControl

    '''<summary>
    '''btnTest control.
    '''</summary>
    Friend WithEvents btnTest As Global.System.Windows.Controls.Button

    '''<summary>
    '''tbTest control.
    '''</summary>
    Friend WithEvents tbTest As Global.System.Windows.Controls.Primitives.ToggleButton
End Class
