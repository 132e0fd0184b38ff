''' <summary>
''' Loads the application's branding images and its enabled flag. Branding data comes from a
''' late-bound PLPLUGF.PLBranding object that works on GData's connection, and GetBrandInfoType
''' returns its recordset. The picture helpers first look for a local file beside the executable
''' (.sps for the splash logo, .ico for icons). If there is none, they decode the image from the
''' recordset's blob field through BlobToPicture or BlobToPictureControl. ImageToIcon turns the
''' loaded image into a form icon, and the About routines show modal dialogs.
''' </summary>
Module modBranding

    Private Declare Function DestroyIcon Lib "user32" (ByVal hIcon As IntPtr) As Boolean

#Region " - DB wrapper Routines"


    Public Function GetBrandInfoType() As ADODB.Recordset
        Dim rsInfoType As ADODB.Recordset
        Dim LIBrandEng As Object

        ' CreateObject binds by ProgID at run time, so the calls made on LIBrandEng are resolved
        ' only when they run.
        LIBrandEng = CreateObject("PLPLUGF.PLBranding")
        LIBrandEng.SVDConnection = GData.Connection
        rsInfoType = LIBrandEng.GetInfoType()

        GetBrandInfoType = rsInfoType
        LIBrandEng = Nothing
    End Function
    Public Function BrandingEnabled(Optional ByVal BrandFieldName As String = "active") As Boolean
        On Error Resume Next
        Dim LIBrandEng As Object
        Dim blnAct As Boolean

        LIBrandEng = CreateObject("PLPLUGF.PLBranding")
        ' The Resume Next above covers only CreateObject. If the class cannot be created, the
        ' result is False; once it exists, On Error GoTo 0 lets errors from the query propagate.
        If Err.Number = 0 Then
            On Error GoTo 0
            LIBrandEng.SVDConnection = GData.Connection
            blnAct = LIBrandEng.BrandingEnabled(BrandFieldName)
            LIBrandEng.SVDConnection = Nothing

        Else
            On Error GoTo 0
            blnAct = False
        End If
        BrandingEnabled = blnAct


        LIBrandEng = Nothing

    End Function
    Public Sub BrandingBlobToPictureCtrl(ByVal FieldName As String, ByRef PicX As System.Windows.Forms.PictureBox)
        Dim rs As ADODB.Recordset
        Dim fld As ADODB.Field
        Dim htmPath As String = ""

        ' The field name chooses the local override file: "splash_logo" looks for AssemblyName.sps
        ' in the application folder, and the icon fields look for AssemblyName.ico. Any other name
        ' leaves htmPath empty, so the image always comes from the database.
        Select Case FieldName
            Case "splash_logo"
                htmPath = WrapPath(My.Application.Info.DirectoryPath) & My.Application.Info.AssemblyName & ".sps"
            Case "icon_app", "icon_rmng"
                htmPath = WrapPath(My.Application.Info.DirectoryPath) & My.Application.Info.AssemblyName & ".ico"
        End Select
        If htmPath > "" And DoesFileExist(htmPath, False) Then
            PicX.Image = System.Drawing.Image.FromFile(htmPath)
        Else

            rs = GetBrandInfoType()
            fld = rs.Fields(FieldName)
            BlobToPictureControl(fld, PicX)
        End If

    End Sub
    Public Function BrandingBlobToPicture(ByVal FieldName As String, ByRef PicX As System.Drawing.Image) As Boolean
        Dim rs As ADODB.Recordset

        Dim fld As ADODB.Field
        Dim htmPath As String = ""
        Select Case FieldName
            Case "splash_logo"
                htmPath = WrapPath(My.Application.Info.DirectoryPath) & My.Application.Info.AssemblyName & ".sps"
            Case "icon_app", "icon_rmng"
                htmPath = WrapPath(My.Application.Info.DirectoryPath) & My.Application.Info.AssemblyName & ".ico"
        End Select
        ' When IsBICore() is true, the icon_rmng field comes from GIntegrator ahead of any local
        ' file or database field.
        If IsBICore() And modCommonExtensions.IsIn(New Object() {"icon_rmng"}, FieldName) Then
            PicX = GIntegrator.ReportManagerIconIDisp
            BrandingBlobToPicture = True
        ElseIf htmPath > "" And DoesFileExist(htmPath, False) Then
            PicX = System.Drawing.Image.FromFile(htmPath)
            BrandingBlobToPicture = True
        Else
            rs = GetBrandInfoType()
            ' A Null field leaves the return value at its default of False and PicX unchanged.
            If Not IsDBNull(rs.Fields(FieldName).Value) Then
                fld = rs.Fields(FieldName)
                BlobToPicture(fld, PicX)
                BrandingBlobToPicture = True
            End If
        End If

    End Function
    Public Function BrandingBlobToFormIcon(ByVal FieldName As String, ByRef frmX As System.Windows.Forms.Form) As Boolean
        Dim rs As ADODB.Recordset

        Dim fld As ADODB.Field
        Dim imgX As Image = Nothing
        Dim htmPath As String = ""
        ' The .ico file is used whatever FieldName is passed, and if it exists it takes priority
        ' over the database.
        htmPath = WrapPath(My.Application.Info.DirectoryPath) & My.Application.Info.AssemblyName & ".ico"

        If DoesFileExist(htmPath, False) Then
            imgX = System.Drawing.Image.FromFile(htmPath)
            frmX.Icon = ImageToIcon(imgX)
            BrandingBlobToFormIcon = True
            Exit Function
        End If
        rs = GetBrandInfoType()

        ' A Null blob returns False and leaves the form's icon as it was.
        If IsDBNull(rs.Fields(FieldName).Value) Then
            BrandingBlobToFormIcon = False
            Exit Function
        End If
        fld = rs.Fields(FieldName)
        ' BlobToPicture fills imgX through its ByRef parameter, and the check below guards against
        ' it still being Nothing.
        BlobToPicture(fld, imgX)

        If IsNothing(imgX) Then
            BrandingBlobToFormIcon = False
            Exit Function
        End If
        frmX.Icon = ImageToIcon(imgX)

        BrandingBlobToFormIcon = True
    End Function
    Private Function ImageToIcon(ByVal imgSource As Image) As System.Drawing.Icon
        ' The image must be a Bitmap, otherwise CType throws an InvalidCastException.
        Dim bmpSource As Bitmap = CType(imgSource, Bitmap)
        Dim hicon As IntPtr = bmpSource.GetHicon()
        Dim tmpIcon As System.Drawing.Icon = System.Drawing.Icon.FromHandle(hicon)
        ' Icon.FromHandle does not own the native handle, so the clone gives an independent icon
        ' before DestroyIcon frees the handle. Without DestroyIcon, each call would leave one icon
        ' handle allocated.
        ImageToIcon = CType(tmpIcon.Clone(), System.Drawing.Icon)
        tmpIcon.Dispose()
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then DestroyIcon(hicon)
    End Function
    Public Sub AboutEvdavia(Optional ByRef ParentForm As Object = Nothing)
        GIntegrator.ShowAboutScreen()

    End Sub
    Public Sub AboutIntegration(Optional ByRef ParentForm As Form = Nothing)
        ' Any error while creating or showing the dialog is ignored.
        On Error Resume Next
        Dim frmX As New frmAboutIntegration

        frmX.StartPosition = FormStartPosition.CenterScreen
        ' ShowDialog blocks until the user closes the form, and only then is the form disposed.
        frmX.ShowDialog()
        frmX.Dispose()

        frmX = Nothing
    End Sub

    Public Function IDispPictureToSafeFormIcon(ByVal PictureX As System.Drawing.Image) As Object
        Dim IB As frmImageBuffer = Nothing
        Dim objX As Object
        ' Any exception returns Nothing, and the Finally block disposes the buffer form whether or
        ' not the conversion succeeded.
        Try
            IB = New frmImageBuffer()
            objX = IB
            Load(objX)
            IB = objX
            IDispPictureToSafeFormIcon = IB.GetIDispPictureToSafeFormIcon(PictureX)
        Catch ex As Exception
            IDispPictureToSafeFormIcon = Nothing
        Finally
            If Not IB Is Nothing Then
                IB.Dispose()
                IB = Nothing
            End If
        End Try
    End Function
#End Region
End Module
