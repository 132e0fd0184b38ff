' Reads a TabControl's client area size and position as Double values. A Nothing instance throws.
Imports BICore
Imports System.Windows.Forms

Namespace Global.UpgradeHelpers.TabControl
    Public Module System_Windows_Forms_TabControl

        Public Function GetClientWidth(ByVal instance As System.Windows.Forms.TabControl) As Double
            Return instance.ClientSize.Width
        End Function

        Public Function GetClientHeight(ByVal instance As System.Windows.Forms.TabControl) As Double
            Return instance.ClientSize.Height
        End Function

        ''' <summary>
        ''' ClientRectangle always starts at the origin, so this returns 0, and the same holds for
        ''' Left.
        ''' </summary>
        Public Function GetClientTop(ByVal instance As System.Windows.Forms.TabControl) As Double
            Return instance.ClientRectangle.Top
        End Function

        Public Function GetClientLeft(ByVal instance As System.Windows.Forms.TabControl) As Double
            Return instance.ClientRectangle.Left
        End Function


    End Module
End Namespace
