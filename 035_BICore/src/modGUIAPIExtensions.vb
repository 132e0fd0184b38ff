Option Strict Off
Option Explicit On

''' <summary>
''' Loads the common controls library before the explorer's list views are created.
''' </summary>
Friend Module modGUIAPIExtensions

    Private Declare Function InitCommonControls Lib "comctl32" () As Integer

    ''' <summary>
    ''' Returns False where the library can't be loaded (the controls then keep their defaults).
    ''' </summary>
    Public Function InitComctl32(ByVal Version As Integer) As Boolean
        Try
            InitCommonControls()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Module
