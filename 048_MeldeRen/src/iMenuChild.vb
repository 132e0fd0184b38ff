''' <summary>
''' A screen the wizard host shows in its content area. The host starts it with InitMenuChild,
''' asks it for the help topic of the screen, and moves on when it raises ButtonClicked with the
''' operation ("NewReport", "LoadReport", "ReportLayout", "RunReport", "MainMenu", "CLOSE", ...)
''' and its argument (a layout name, a file name or "").
''' </summary>
Public Interface iMenuChild
    Event ButtonClicked(ByVal Operation As String, ByVal Args As String)
    Sub InitMenuChild()
    Function ReturnHelpTopic() As String
End Interface
