' Lays out up to four labelled input controls (server, catalog, user name, password) in a vertical
' stack and exposes their values as string properties. Setting ServerAddMethod or CatalogAddMethod
' swaps that slot's control for a different input type, carrying over the stored alias and the
' current value. Setting a caption or alias to "N/A" disposes that control and clears its field,
' and RedrawControls then restacks the rest. The server and catalog fields are read through stub
' properties that rebuild a plain text control whenever the field is Nothing.
Imports RALVORIX

Public Class ucDBConnection
    Private mblnPwdVisible As Boolean = False
    Private mblnVisible As Boolean = False
    Private mblnCatalogVisible As Boolean = False
    Private mblnServerVisible As Boolean = False
    ''' <summary>
    ''' Remember the last value given to each add-method property; they start at eNone even though
    ''' the constructor already puts text controls in both slots.
    ''' </summary>
    Private mlngServerAddMethod As DBAddFlagsEnum = DBAddFlagsEnum.eNone
    Private mlngCatalogAddMethod As DBAddFlagsEnum = DBAddFlagsEnum.eNone
    ''' <summary>
    ''' Written by the PVSDBName setter, but the getter reads the textbox, so this copy does not
    ''' reflect later typing.
    ''' </summary>
    Private mstrPVSDBName As String
    Private mstrServer As String
    Private mstrCatalog As String
    ''' <summary>
    ''' Caption text that ServerAddMethod and CatalogAddMethod copy onto a replacement control, so
    ''' the caption should be set before the add method if it must survive the swap.
    ''' </summary>
    Private mstrServerAlias As String
    Private mstrCatalogAlias As String
    Private mstrUID As String
    Private mstrPwd As String
    Private ctlCatalogSelect As ucInheritableSelectControl
    Private ctlServerSelect As ucInheritableSelectControl
    Private ctlUserName As ucInheritableSelectControl
    Private ctlPassword As ucInheritableSelectControl

    ''' <summary>
    ''' Goes through the stub, so a read after the server slot was cleared by "N/A" returns the
    ''' value of a newly created text control.
    ''' </summary>
    Public Property Server() As String
        Get
            Return ServerSelectControlStub.MyValue
        End Get
        Set(ByVal Value As String)
            Me.ServerSelectControlStub.MyValue = Value
        End Set
    End Property
    Public Property Catalog() As String
        Get
            Return CatalogSelectControlStub.MyValue
        End Get
        Set(ByVal Value As String)
            Me.CatalogSelectControlStub.MyValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Both accessors dereference ctlUserName directly, so they require that UserAlias was never
    ''' set to "N/A".
    ''' </summary>
    Public Property UserID() As String
        Get
            Return ctlUserName.MyValue
        End Get
        Set(ByVal Value As String)
            Me.ctlUserName.MyValue = Value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return ctlPassword.MyValue
        End Get
        Set(ByVal Value As String)
            Me.ctlPassword.MyValue = Value
        End Set
    End Property

    ''' <summary>
    ''' The "N/A" test uppercases the value, so "n/a" also removes the control, and a Nothing value
    ''' throws on ToUpper.
    ''' </summary>
    Public Property ServerCaption() As String
        Get
            ServerCaption = mstrServerAlias
        End Get
        Set(ByVal Value As String)
            mstrServerAlias = Value
            If Value.ToUpper = "N/A" Then
                With Me.ServerSelectControlStub
                    .Caption = "Server N/A"
                    .Enabled = False
                    .Visible = False
                    .Dispose()
                End With
                ' Clearing the field makes RedrawControls skip this slot and close the gap; the
                ' next stub access creates a replacement.
                Me.ctlServerSelect = Nothing
            Else
                Me.ServerSelectControlStub.Caption = Value
            End If
            RedrawControls()
        End Set
    End Property
    ''' <summary>
    ''' Same rules as ServerCaption, applied to the catalog slot.
    ''' </summary>
    Public Property CatalogCaption() As String
        Get
            CatalogCaption = mstrCatalogAlias
        End Get
        Set(ByVal Value As String)
            mstrCatalogAlias = Value
            If Value.ToUpper = "N/A" Then
                With Me.CatalogSelectControlStub
                    .Caption = "Catalog N/A"
                    .Enabled = False
                    .Visible = False
                    .Dispose()
                End With
                Me.ctlCatalogSelect = Nothing
            Else
                Me.CatalogSelectControlStub.Caption = Value
            End If
            RedrawControls()
        End Set
    End Property
    ''' <summary>
    ''' Unlike the caption setters, this does not call RedrawControls, so the gap left by "N/A"
    ''' stays until the next resize or caption change. A second "N/A" throws because the field is
    ''' already Nothing.
    ''' </summary>
    Public Property UserAlias() As String
        Get
            UserAlias = If(Me.ctlUserName Is Nothing, "N/A", Me.ctlUserName.Caption)
        End Get
        Set(ByVal Value As String)
            If Value.ToUpper = "N/A" Then
                Me.ctlUserName.Caption = "Username N/A"
                Me.ctlUserName.Enabled = False
                Me.ctlUserName.Visible = False
                Me.ctlUserName.Dispose()
                Me.ctlUserName = Nothing
            Else
                Me.ctlUserName.Caption = Value
            End If
        End Set
    End Property
    Public Property PasswordAlias() As String
        Get
            PasswordAlias = If(Me.ctlPassword Is Nothing, "N/A", Me.ctlPassword.Caption)
        End Get
        Set(ByVal Value As String)
            If Value.ToUpper = "N/A" Then
                Me.ctlPassword.Caption = "Password N/A"
                Me.ctlPassword.Enabled = False
                Me.ctlPassword.Visible = False
                Me.ctlPassword.Dispose()
                Me.ctlPassword = Nothing
            Else
                Me.ctlPassword.Caption = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Mapping: ePath gives a path browser, eFile a file browser, eSRV a computer browser and eDSN
    ''' a DSN selector; eNone, eType, ePVDB, ePVDBAUTOCREATEPATH and any other value give a text
    ''' entry.
    ''' </summary>
    Public Property ServerAddMethod() As DBAddFlagsEnum
        Get
            ServerAddMethod = mlngServerAddMethod
        End Get
        Set(ByVal Value As DBAddFlagsEnum)
            Dim tmpNewCtrl As ucInheritableSelectControl
            Select Case Value
                Case DBAddFlagsEnum.eNone
                    tmpNewCtrl = New ucALEnterText()
                Case DBAddFlagsEnum.eType
                    tmpNewCtrl = New ucALEnterText()
                Case DBAddFlagsEnum.ePath
                    tmpNewCtrl = New ucALPathBrowseTo()

                Case DBAddFlagsEnum.eFile
                    tmpNewCtrl = New ucALFileBrowseTo()
                Case DBAddFlagsEnum.ePVDB
                    tmpNewCtrl = New ucALEnterText()
                Case DBAddFlagsEnum.eSRV
                    tmpNewCtrl = New ucALComputerBrowseTo()
                Case DBAddFlagsEnum.eDSN
                    tmpNewCtrl = New ucALSelectDSN()
                Case DBAddFlagsEnum.ePVDBAUTOCREATEPATH
                    tmpNewCtrl = New ucALEnterText()
                Case Else
                    tmpNewCtrl = New ucALEnterText()
            End Select
            ' The caption comes from mstrServerAlias, not from the old control, so it is Nothing
            ' if ServerCaption was never set. The old value is copied before disposal so typed
            ' input carries over.
            If Not ctlServerSelect Is Nothing Then
                With ctlServerSelect
                    tmpNewCtrl.Caption = mstrServerAlias
                    tmpNewCtrl.MyValue = ctlServerSelect.MyValue
                End With
                ctlServerSelect.Visible = False
                ctlServerSelect.Dispose()
            End If
            ' If the slot was cleared by "N/A", this brings it back as a visible, laid-out
            ' control. Tab index 0 keeps the server first.
            ctlServerSelect = tmpNewCtrl
            Me.Controls.Add(tmpNewCtrl)
            tmpNewCtrl.Editable = True
            tmpNewCtrl.TabIndex = 0
            RedrawControls()
            mlngServerAddMethod = Value
        End Set
    End Property
    ''' <summary>
    ''' Mirrors ServerAddMethod for the catalog slot, using mstrCatalogAlias and tab index 1.
    ''' </summary>
    Public Property CatalogAddMethod() As DBAddFlagsEnum
        Get
            CatalogAddMethod = mlngCatalogAddMethod
        End Get
        Set(ByVal Value As DBAddFlagsEnum)
            Dim tmpNewCtrl As ucInheritableSelectControl
            Select Case Value
                Case DBAddFlagsEnum.eNone
                    tmpNewCtrl = New ucALEnterText()
                Case DBAddFlagsEnum.eType
                    tmpNewCtrl = New ucALEnterText()
                Case DBAddFlagsEnum.ePath
                    tmpNewCtrl = New ucALPathBrowseTo()
                Case DBAddFlagsEnum.eFile
                    tmpNewCtrl = New ucALFileBrowseTo()
                Case DBAddFlagsEnum.ePVDB
                    tmpNewCtrl = New ucALEnterText()
                Case DBAddFlagsEnum.eSRV
                    tmpNewCtrl = New ucALComputerBrowseTo()
                Case DBAddFlagsEnum.eDSN
                    tmpNewCtrl = New ucALSelectDSN()
                Case DBAddFlagsEnum.ePVDBAUTOCREATEPATH
                    tmpNewCtrl = New ucALEnterText()
                Case Else
                    tmpNewCtrl = New ucALEnterText()
            End Select
            If Not ctlCatalogSelect Is Nothing Then
                With ctlCatalogSelect
                    tmpNewCtrl.Caption = mstrCatalogAlias
                    tmpNewCtrl.MyValue = ctlCatalogSelect.MyValue
                End With
                ctlCatalogSelect.Visible = False
                ctlCatalogSelect.Dispose()
            End If
            ctlCatalogSelect = tmpNewCtrl
            Me.Controls.Add(tmpNewCtrl)
            tmpNewCtrl.Editable = True
            tmpNewCtrl.TabIndex = 1
            RedrawControls()
            mlngCatalogAddMethod = Value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns whatever is in the textbox now. The setter shows the label and the
    ''' textbox only for a non-empty value, and a Nothing value throws on Length.
    ''' </summary>
    Public Property PVSDBName() As String
        Get
            Return txtPervasiveDBName.Text
        End Get
        Set(ByVal Value As String)
            lblPVSDBName.Visible = (Value.Length > 0)
            txtPervasiveDBName.Visible = (Value.Length > 0)
            txtPervasiveDBName.Text = Value
            mstrPVSDBName = Value
        End Set
    End Property
    ''' <summary>
    ''' Depends only on the catalog add method; the server add method plays no part.
    ''' </summary>
    Public ReadOnly Property RequiresAutoCreateofDependantObjects()
        Get
            If CatalogAddMethod = DBAddFlagsEnum.ePVDBAUTOCREATEPATH Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Does nothing unless the catalog add method is ePVDBAUTOCREATEPATH, the same test used by
    ''' RequiresAutoCreateofDependantObjects. The drop is called before the create, using the
    ''' textbox database name and the server and catalog values.
    ''' </summary>
    Public Sub AutoCreateDependentObjects()
        If CatalogAddMethod = DBAddFlagsEnum.ePVDBAUTOCREATEPATH Then
            TryDropSAASPVDB(PVSDBName)
            TryCreateSAASPVDB(Me.ServerSelectControlStub.MyValue, Me.CatalogSelectControlStub.MyValue, PVSDBName)
        End If
    End Sub
    
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.ctlServerSelect = New ucALEnterText()
        ' All four slots start as entry controls, with a masked password control, so every
        ' property works before any add method or caption is set.
        Me.ctlCatalogSelect = New ucALEnterText()
        Me.ctlUserName = New ucALEnterText()
        Me.ctlPassword = New ucALEnterPassword()
        ' The stubs return the fields just assigned, so no extra controls are created here.
        Me.ServerSelectControlStub.Editable = True
        Me.CatalogSelectControlStub.Editable = True
        Me.ctlUserName.Editable = True
        Me.ctlPassword.Editable = True
        Me.ctlUserName.Caption = "User Name"
        Me.ctlPassword.Caption = "Password"
        ' The user and password controls keep tab indexes 3 and 4 after the add-method setters
        ' give the server 0 and the catalog 1.
        Me.ctlUserName.TabIndex = 3
        Me.ctlPassword.TabIndex = 4
        With Controls
            ' The order of adding does not affect placement, because RedrawControls sets each
            ' position explicitly.
            .Add(Me.CatalogSelectControlStub)
            .Add(Me.ServerSelectControlStub)
            .Add(Me.ctlUserName)
            .Add(Me.ctlPassword)
        End With
    End Sub


    ''' <summary>
    ''' Re-running the layout keeps each control's width tied to the current control width.
    ''' </summary>
    Private Sub ucDBConnection_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        RedrawControls()
    End Sub
    ''' <summary>
    ''' Stacks the slots in a fixed order (server, catalog, user, password), skipping any that are
    ''' Nothing, each at left 5, width Me.Width - 10 and 15 pixels below the one above. With heights
    ''' of 20, the tops are 0, 35, 70 and 105; if the catalog slot is cleared, the user and password
    ''' tops become 35 and 70.
    ''' </summary>
    Private Sub RedrawControls()
        Dim lngTmpTop As Long = 0
        With Me
            If Not Me.ctlServerSelect Is Nothing Then
                With Me.ctlServerSelect
                    .Top = lngTmpTop
                    .Left = 5
                    .Width = Me.Width - 10
                    ' This forces the slot visible again, so hiding one from outside lasts only
                    ' until the next redraw.
                    .Visible = True
                    lngTmpTop += .Height + 15
                End With
            End If
            If Not Me.ctlCatalogSelect Is Nothing Then
                With Me.ctlCatalogSelect
                    .Top = lngTmpTop
                    .Left = 5
                    .Width = Me.Width - 10
                    .Visible = True
                    lngTmpTop += .Height + 15
                End With
            End If
            If Not Me.ctlUserName Is Nothing Then
                With Me.ctlUserName
                    .Top = lngTmpTop
                    .Left = 5
                    .Width = Me.Width - 10
                    .Visible = True
                    lngTmpTop += .Height + 15
                End With
            End If
            If Not Me.ctlPassword Is Nothing Then
                With Me.ctlPassword
                    .Top = lngTmpTop
                    .Left = 5
                    .Width = Me.Width - 10
                    .Visible = True
                    lngTmpTop += .Height + 15
                End With
            End If
        End With
    End Sub
 
    ''' <summary>
    ''' Creates the replacement without adding it to Controls and without a caption, so it holds a
    ''' value but is not shown inside this control.
    ''' </summary>
    Private ReadOnly Property ServerSelectControlStub() As ucInheritableSelectControl
        Get
            If ctlServerSelect Is Nothing Then
                ctlServerSelect = New ucALEnterText()
            End If
            Return ctlServerSelect
        End Get

    End Property
    ''' <summary>
    ''' Same lazy re-creation as ServerSelectControlStub, for the catalog slot.
    ''' </summary>
    Private ReadOnly Property CatalogSelectControlStub() As ucInheritableSelectControl
        Get
            If ctlCatalogSelect Is Nothing Then
                ctlCatalogSelect = New ucALEnterText()
            End If
            Return ctlCatalogSelect
        End Get
    End Property
End Class
