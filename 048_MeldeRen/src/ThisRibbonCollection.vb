' Gives typed access to the SIRibbon ribbon held by the RibbonCollectionBase base class, which is
' built from the RibbonFactory passed to the constructor.
Option Strict On
Option Explicit On


Imports System.ComponentModel
Imports Microsoft.Office.Tools.Ribbon

<System.Diagnostics.DebuggerNonUserCode()> _
<Global.System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "17.0.0.0")> _
Friend NotInheritable Class ThisRibbonCollection
    Inherits Global.Microsoft.Office.Tools.Ribbon.RibbonCollectionBase

    <System.Diagnostics.DebuggerNonUserCode()> _
    Friend ReadOnly Property SIRibbon() As SIRibbon
        Get
            ' Finds the ribbon by its type through the base class lookup, so callers get an
            ' SIRibbon without casting.
            Return Me.GetRibbon(Of SIRibbon)()
        End Get
    End Property

    Friend Sub New(ByVal factory As Global.Microsoft.Office.Tools.Ribbon.RibbonFactory)
        MyBase.New(factory)
    End Sub
End Class
