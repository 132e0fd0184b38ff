Option Strict Off
Option Explicit On

''' <summary>
''' A fixed error whose description has the product name swapped for the system name when raised.
''' </summary>
Friend Class CError
	
	Public Number As Integer
	Public Description As String
	Public Source As String
	Public HelpContext As String
	Public HelpFile As String

    Enum RaiseActions
        eRaiseAndClear = 1
        eRaiseNoClear = 2
        eClearNoRaise = 3
    End Enum

    ''' <summary>
    ''' HelpContext is not passed to Err.Raise.
    ''' </summary>
    Public Sub RaiseMe()

        Dim vDescription As String

        vDescription = Me.Description

        If gstrSystemName <> "Evdavia" Then
            vDescription = Replace(vDescription, "Evdavia", gstrSystemName)
        End If

        'UPGRADE_WARNING: Err object has been reset to its default property or value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="92AFBBDB-7B1D-4B0D-8D2B-BFD5F67C1AC1"'
        Err.Raise(Me.Number, Me.Source, vDescription, Me.HelpFile)

    End Sub

End Class
