' Adds to CXLentRoot a read-only string that is read on each access from the shared GSesh store
' under one fixed key.
Option Explicit On
Option Strict On

Imports Microsoft.VisualBasic.PowerPacks
Imports PLLIB.modMain
Imports PLLIB
Imports ALBICORE.modMain
Imports ALBICORE.Report.Redmine
Imports SCG = System.Collections.Generic

Partial Public Class CXLentRoot
    Implements PLLIB.IBrowsable, PLLIB.IAddChildren, PLLIB.IEditable, PLLIB.IDisplay, PLLIB.ICustomMethods, PLLIB.IPasteInto, PLLIB.IMessageBoard, PLLIB.IPermissionCheck, PLLIB.ISnapChooseIcon, PLLIB.ISignalUI
    Public ReadOnly Property WorkingSetMetaDataVersion As String
        Get
            ' Nothing is cached here, and CStr converts whatever object is stored.
            Return CStr(GSesh.Item("@METADATAVER@"))
        End Get
    End Property
End Class
