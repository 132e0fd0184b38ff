' Rebuilds the property-edit panel for one object. It first unloads every control-array element
' except the template at LBound. Then, for each field in the object's EditFields, it loads a label
' and an input control chosen by the field's EditMethod, fills it from the object's RawData record
' (or a derived value), and stores that value back into the field. Controls are stacked top to
' bottom, each placed relative to the previous one kept in oLastCntl. Afterwards the
' advanced-settings checkbox, edit frame, description label and scroll bar are sized to match the
' new controls. The method writes the form state mclnCurrentEdit, moLookupArray, mblnNotInEdit and
' mlngLastPropBottom.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports PLLIB

Imports System.IO.Directory
Imports ADODB
Imports System.ComponentModel
Imports System.Enum
Partial Friend Class frmIxsaNixAdmin
    Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' O is also used through IBrowsable (RawData, ID) and optionally through _IExposeMandatoryFields
  ''' and IDescribable. Each field's label and its input controls get Tag = the field's 1-based
  ''' position in EditFields, so the label and its controls share the same number.
  ''' </summary>
  Private Sub ShowEdits(ByRef O As IEditable)

    Dim oCntl As System.Windows.Forms.Control
    Dim oLastCntl As System.Windows.Forms.Control
    Dim vFieldVal As Object
    Dim bHasMandatory As Boolean
    Dim oMandatory As _IExposeMandatoryFields
    Dim oCField As Cfield
    Dim iLoop As Integer
    Dim lngIndex As Integer
    Dim oFntl As System.Windows.Forms.Control
    Dim oCmd As System.Windows.Forms.Control
    Dim oBrow As IBrowsable
    Dim oIDescribable As IDescribable
    Dim lngAdvancedCount As Integer
    Dim clrTheme As System.Drawing.Color
    Dim lngSelIndex As Integer
    Dim oItemData As Object
    Dim bFromFind As Object
    Dim oCmb As System.Windows.Forms.ComboBox
    Dim oLst As System.Windows.Forms.ListView
    On Error GoTo ERROR_HANDLER

    ' Stays True while the controls are rebuilt and is cleared only at the end of the normal path,
    ' so it remains True if the error handler runs.
    mblnNotInEdit = True
    EditScrollReset()

    ' With Option Strict Off this assignment is a late conversion, so O must also implement
    ' IBrowsable or an error goes to ERROR_HANDLER.
    oBrow = O
    ' Kept at form level; each CField in it has its Value set from the record below.
    mclnCurrentEdit = O.EditFields
    lngAdvancedCount = 0

    ' Mandatory-field marking happens only when the object exposes this interface; otherwise
    ' labels stay plain.
    If TypeOf oBrow Is _IExposeMandatoryFields Then
      bHasMandatory = True
      oMandatory = oBrow
    End If

    'Get rid of the stuff added last time around
    For iLoop = (Me.lblField.UBound) To (lblField.LBound + 1) Step -1
      ' Loops run downward from UBound and stop above LBound, so the LBound element of each array
      ' survives as the template that later Load calls clone; lblField(0) is also used as the
      ' first layout anchor.
      lblField.Unload(CShort(iLoop))
    Next iLoop

    For iLoop = Me.txtField.UBound To txtField.LBound + 1 Step -1
      Me.txtField.Unload(CShort(iLoop))
    Next iLoop

    For iLoop = Me.txtFieldDigits.UBound To txtFieldDigits.LBound + 1 Step -1
      Me.txtFieldDigits.Unload(CShort(iLoop))
    Next iLoop

    For iLoop = Me.txtFieldDecimal.UBound To txtFieldDecimal.LBound + 1 Step -1
      Me.txtFieldDecimal.Unload(CShort(iLoop))
    Next iLoop

    For iLoop = Me.rtfField.UBound To rtfField.LBound + 1 Step -1
      Me.rtfField.Unload(CShort(iLoop))
    Next iLoop

    For iLoop = Me.txtFieldMulti.UBound To txtFieldMulti.LBound + 1 Step -1
      Me.txtFieldMulti.Unload(CShort(iLoop))
    Next iLoop

    For iLoop = Me.rtfFieldMulti.UBound To rtfFieldMulti.LBound + 1 Step -1
      Me.rtfFieldMulti.Unload(CShort(iLoop))
    Next iLoop

    For iLoop = Me.cboField.UBound To cboField.LBound + 1 Step -1
      Me.cboField.Unload(CShort(iLoop))
    Next iLoop

    For iLoop = Me.cboLookup.UBound To cboLookup.LBound + 1 Step -1
      Me.cboLookup.Unload(CShort(iLoop))
    Next iLoop

    For iLoop = Me.cmdSelectSysVar.UBound To cmdSelectSysVar.LBound + 1 Step -1
      Me.cmdSelectSysVar.Unload(CShort(iLoop))
    Next iLoop
    'Unload All cmdField_s
    For iLoop = Me.cmdField.UBound To cmdField.LBound + 1 Step -1
      Me.cmdField.Unload(CShort(iLoop))
    Next iLoop

    For iLoop = Me.chkField.UBound To chkField.LBound + 1 Step -1
      Me.chkField.Unload(CShort(iLoop))
    Next iLoop

    For iLoop = Me.cmdExec.UBound To cmdExec.LBound + 1 Step -1
      Me.cmdExec.Unload(CShort(iLoop))
    Next iLoop

    For iLoop = Me.lstField.UBound To lstField.LBound + 1 Step -1
      Me.lstField.Unload(CShort(iLoop))
    Next iLoop

    For iLoop = Me.picField.UBound To picField.LBound + 1 Step -1
      Me.picField.Unload(CShort(iLoop))
    Next iLoop

    ' When EditFields is Nothing no field controls are created, and oLastCntl stays unset for the
    ' sizing code after the loop.
    If mclnCurrentEdit Is Nothing = False Then

      ' Field position counter, starting at 1 and incremented once per field whatever its
      ' EditMethod, so it matches the field's index in mclnCurrentEdit.
      iLoop = 1
      oLastCntl = Me.lblField(0)
      ' Moves the template label up by its own height minus 100 twips. Its bottom then sits at 100
      ' twips, and the first loaded label (anchor bottom + 100) lands at about 200 twips from the
      ' top.
      oLastCntl.Top = TwipsToPixelsY(-PixelsToTwipsY(oLastCntl.Height) + 100)
      For Each oCField In mclnCurrentEdit 'cCField collection

        ' A name such as "ME.Total" is resolved by passing "Total" (the text after the first three
        ' characters) to GetBrowsableDerivedFieldValue instead of reading a RawData column.
        If Microsoft.VisualBasic.Left(oCField.Name, 3) = "ME." Then
          'its a derived table screen only field
          vFieldVal = GetBrowsableDerivedFieldValue(XCast.CastToRealType(oBrow), Mid(oCField.Name, 4), GSesh.Item("IgnoreDerivedFieldErrors"))
          ' Marks the value as derived; the combo and lookup branches then store vFieldVal instead
          ' of the raw column value.
          bFromFind = True
        Else
          bFromFind = False
          ' These three methods read no column. Their branches below never store vFieldVal: the
          ' two metabase methods show a label text, and eExec only builds a button.
          If Not IsIn(New Object() {enumEditMethod.eSettingFromMetabase, enumEditMethod.eExec, enumEditMethod.eTransformationToMetabase}, oCField.EditMethod) Then
            ' The session switch selects GetSQLCESafeValue instead of direct Fields access when
            ' reading the column.
            If Not GSesh("SQLCESVD") Then
              vFieldVal = oBrow.RawData.Fields(oCField.Name).Value
            Else
              vFieldVal = GetSQLCESafeValue(oBrow.RawData, oCField.Name)
            End If
          End If
        End If

        ' Any method above the highest one this screen handles is rewritten on the field itself.
        ' It is then drawn as a read-only, red NEED_CONSOLE_UPDATE placeholder below. The column
        ' value was already read above.
        If oCField.EditMethod > MAX_SUPPORTED_CONSOLE_EDIT_METHOD Then oCField.EditMethod = enumEditMethod.eTransformationToMetabase

        Me.lblField.Load(CShort(Me.lblField.UBound + 1))
        With Me.lblField(Me.lblField.UBound)
          ' Advanced fields get a hidden label; the chkShowAdvanced handling after the loop
          ' decides whether the user can reveal them.
          .Visible = Not oCField.Advanced
          .Text = oCField.Alias
          ' Places the label 100 twips below the bottom of the previous control. At 96 DPI (15
          ' twips per pixel) that is a gap of about 7 pixels.
          .Top = TwipsToPixelsY((PixelsToTwipsY(oLastCntl.Top) + PixelsToTwipsY(oLastCntl.Height)) + 100)
          .Tag = iLoop
          ' The label becomes the anchor, so the input control below is placed under it (or beside
          ' it for checkboxes and exec buttons).
          oLastCntl = Me.CacheScroll(Me.lblField(Me.lblField.UBound))

          If bHasMandatory Then
            ' MandatoryFields is checked only when it is an array; any other value leaves every
            ' label unmarked.
            If IsArray(oMandatory.MandatoryFields) Then
              If IsIn(oMandatory.MandatoryFields, oCField.Name) Then
                ' Mandatory fields show red label text with " *" appended to the alias.
                .ForeColor = System.Drawing.Color.Red
                .Text = .Text & " *"
              End If
            End If
          End If
        End With

        ' Every text-like edit method lands here. The nested If picks which control array to load
        ' from (multiline, rich text, digits-only, decimal, picture or plain text), and later
        ' blocks apply styling, value, read-only state and height by method.
        If oCField.EditMethod = enumEditMethod.eTextString Or
               oCField.EditMethod = enumEditMethod.eKeyValue Or
               oCField.EditMethod = enumEditMethod.eTextDisplayDenyInputComputeOnGet Or
               oCField.EditMethod = enumEditMethod.eAccessLogAudit Or
               oCField.EditMethod = enumEditMethod.eFile Or
               oCField.EditMethod = enumEditMethod.eFileSaveAction Or
               oCField.EditMethod = enumEditMethod.eUserDefinedFields Or
               oCField.EditMethod = enumEditMethod.eFileSaveActionButtonAsPassword Or
               oCField.EditMethod = enumEditMethod.eFileLoadAndSaveToMetabaseTable Or
               oCField.EditMethod = enumEditMethod.eReadOnlyThumbnail Or
               oCField.EditMethod = enumEditMethod.eEmailAddressAndLDAP Or
               oCField.EditMethod = enumEditMethod.eXMLBasedScript Or
               oCField.EditMethod = enumEditMethod.eSQLBasedScript Or
               oCField.EditMethod = enumEditMethod.eSettingFromMetabase Or
               oCField.EditMethod = enumEditMethod.eTransformationToMetabase Or
               oCField.EditMethod = enumEditMethod.eFolder Or
               oCField.EditMethod = enumEditMethod.eExtendedFolderBrowserDialogHelper Or
               oCField.EditMethod = enumEditMethod.eGroupingWithinGroup Or
               oCField.EditMethod = enumEditMethod.eDocumentWhereClause Or
               oCField.EditMethod = enumEditMethod.eTemplate Or
               oCField.EditMethod = enumEditMethod.eNotUsed60_eRichGroupByScript Or
               oCField.EditMethod = enumEditMethod.eNotUsed61_eRichGroupByScript Or
               oCField.EditMethod = enumEditMethod.eFunctionBuilder Or
               oCField.EditMethod = enumEditMethod.eNumericTextBasedOnNumeric Or
               oCField.EditMethod = enumEditMethod.eAutoIncrement Or
               oCField.EditMethod = enumEditMethod.eNumericTextBasedOnFloat Or
               oCField.EditMethod = enumEditMethod.eRegistryKey Or
               oCField.EditMethod = enumEditMethod.eTemplateWithSQLEdit Or
               oCField.EditMethod = enumEditMethod.eDateGroupByYear Or
               oCField.EditMethod = enumEditMethod.eODBCDataSources Or
               oCField.EditMethod = enumEditMethod.eTextStringWithMandatoryValueFromList Or
               oCField.EditMethod = enumEditMethod.eAutoIncrementWithEncryptedPassword Or
               oCField.EditMethod = MAX_SUPPORTED_CONSOLE_EDIT_METHOD Or
               oCField.EditMethod = enumEditMethod.ePVSDatabase Or
               oCField.EditMethod = enumEditMethod.eMachine Or
               oCField.EditMethod = enumEditMethod.eOLAPDatabase Or
               oCField.EditMethod = enumEditMethod.eNewGuid Or
               oCField.EditMethod = enumEditMethod.eSQLEditor Then

          ' Audit, template, where-clause and template-with-SQL fields get the multiline text
          ' array; their height is also multiplied by six further down.
          If oCField.EditMethod = enumEditMethod.eAccessLogAudit Or oCField.EditMethod = enumEditMethod.eTemplate Or
              oCField.EditMethod = enumEditMethod.eDocumentWhereClause Or oCField.EditMethod = enumEditMethod.eTemplateWithSQLEdit Then
            'Need a multiline text input
            Me.txtFieldMulti.Load(CShort(Me.txtFieldMulti.UBound + 1))
            oCntl = Me.txtFieldMulti(Me.txtFieldMulti.UBound)
          ElseIf oCField.EditMethod = enumEditMethod.eNotUsed60_eRichGroupByScript Or oCField.EditMethod = enumEditMethod.eNotUsed61_eRichGroupByScript Then
            'Need a multiline text input
            Me.rtfFieldMulti.Load(CShort(Me.rtfFieldMulti.UBound + 1))
            ' Both rich group-by script methods use the multiline rich text array, whose content
            ' is set through Rtf below.
            oCntl = Me.rtfFieldMulti(Me.rtfFieldMulti.UBound)
          ElseIf oCField.EditMethod = enumEditMethod.eXMLBasedScript Or oCField.EditMethod = enumEditMethod.eSQLBasedScript Then
            Me.rtfField.Load(CShort(Me.rtfField.UBound + 1))
            oCntl = Me.rtfField(Me.rtfField.UBound)
          ElseIf oCField.EditMethod = enumEditMethod.eNumericTextBasedOnNumeric Or oCField.EditMethod = enumEditMethod.eAutoIncrement Then
            Me.txtFieldDigits.Load(CShort(Me.txtFieldDigits.UBound + 1))
            oCntl = Me.txtFieldDigits(Me.txtFieldDigits.UBound)
          ElseIf oCField.EditMethod = enumEditMethod.eNumericTextBasedOnFloat Then
            Me.txtFieldDecimal.Load(CShort(Me.txtFieldDecimal.UBound + 1))
            oCntl = Me.txtFieldDecimal(Me.txtFieldDecimal.UBound)
          ElseIf oCField.EditMethod = enumEditMethod.eFileLoadAndSaveToMetabaseTable Or oCField.EditMethod = enumEditMethod.eReadOnlyThumbnail Then
            Me.picField.Load(CShort(Me.picField.UBound + 1))
            ' Both methods get a picture control, which receives image data instead of text and is
            ' left out of MaxLength.
            oCntl = Me.picField(Me.picField.UBound)
          Else
            Me.txtField.Load(CShort(Me.txtField.UBound + 1))
            ' Every other method in the list falls back to a plain text box.
            oCntl = Me.txtField(Me.txtField.UBound)
          End If

          ' These methods are shown in Courier New 8.25pt with DARK_GREEN text.
          If oCField.EditMethod = enumEditMethod.eGroupingWithinGroup Or
                 oCField.EditMethod = enumEditMethod.eDocumentWhereClause Or
                 oCField.EditMethod = enumEditMethod.eTemplate Or
                 oCField.EditMethod = enumEditMethod.eFunctionBuilder Or
                 oCField.EditMethod = enumEditMethod.eRegistryKey Then

            With oCntl
              .Font = New Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
              .ForeColor = System.Drawing.ColorTranslator.FromOle(DARK_GREEN)
            End With
          End If

          ' SQL editor fields end up with black text on the session theme colour.
          If oCField.EditMethod = enumEditMethod.eSQLEditor Then
            With oCntl
              .ForeColor = System.Drawing.Color.Black
              .BackColor = System.Drawing.ColorTranslator.FromOle(LIGHT_YELLOW)
              clrTheme = System.Drawing.ColorTranslator.FromOle(CInt(GSesh.Item("ThemeColor")))
              .BackColor = clrTheme
            End With
          End If

          If oCField.EditMethod = enumEditMethod.eNotUsed60_eRichGroupByScript Or oCField.EditMethod = enumEditMethod.eNotUsed61_eRichGroupByScript Then
            With oCntl
              .Font = New Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            End With
          End If

          ' eUserDefinedFields values are masked with "*" whenever the loaded control is a
          ' TextBox.
          If oCField.EditMethod = enumEditMethod.eUserDefinedFields Then
            If (TypeOf oCntl Is System.Windows.Forms.TextBox) Then
              With CType(oCntl, System.Windows.Forms.TextBox)
                'Specify the passwordchar if password mode on
                .PasswordChar = "*"c
              End With
            End If
          End If

          ' Email/LDAP fields get a single border, blue text and a fixed OLE system colour
          ' background, instead of the theme colour used for the other read-only fields.
          If oCField.EditMethod = enumEditMethod.eEmailAddressAndLDAP Then
            With CType(oCntl, System.Windows.Forms.TextBoxBase)
              .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
              .BackColor = System.Drawing.ColorTranslator.FromOle(&H8000000F)
              .ForeColor = Color.Blue
            End With
          End If

          ' MaxLength follows the field's Length for combo, rich text and text boxes; picture
          ' fields are skipped because they hold no text.
          If oCField.EditMethod <> enumEditMethod.eFileLoadAndSaveToMetabaseTable And oCField.EditMethod <> enumEditMethod.eReadOnlyThumbnail Then
            If TypeOf oCntl Is System.Windows.Forms.ComboBox Then
              CType(oCntl, System.Windows.Forms.ComboBox).MaxLength = oCField.Length
            ElseIf TypeOf oCntl Is RichTextBox Then
              CType(oCntl, System.Windows.Forms.RichTextBox).MaxLength = oCField.Length
            ElseIf TypeOf oCntl Is System.Windows.Forms.TextBox Then
              CType(oCntl, System.Windows.Forms.TextBox).MaxLength = oCField.Length
            End If
          End If

          If oCField.EditMethod = enumEditMethod.eFile Or oCField.EditMethod = enumEditMethod.eFileSaveAction Then
            oCntl.ForeColor = Color.Blue
          End If

          ' The input sits 10 twips below its label, the label being the current anchor.
          oCntl.Top = TwipsToPixelsY((PixelsToTwipsY(oLastCntl.Top) + PixelsToTwipsY(oLastCntl.Height)) + 10)

          If oCField.EditMethod = enumEditMethod.eXMLBasedScript Or oCField.EditMethod = enumEditMethod.eSQLBasedScript Then
            ' Script fields go through SafeSetRichTextBoxText; a Null value becomes an empty
            ' string.
            SafeSetRichTextBoxText(oCntl, CStr(MapNull(vFieldVal, "")))

          ElseIf oCField.EditMethod = enumEditMethod.eSettingFromMetabase Then
            ' The two metabase methods show a localised notice instead of data, and their Value is
            ' left untouched below.
            oCntl.Text = GLOB.AXLentAdmin.GetLabel("NEED_METABASE_UPDATE", Nothing)
          ElseIf oCField.EditMethod = enumEditMethod.eTransformationToMetabase Then
            oCntl.Text = GLOB.AXLentAdmin.GetLabel("NEED_CONSOLE_UPDATE", Nothing)
          ElseIf oCField.EditMethod = enumEditMethod.eDateGroupByYear Then
            Dim strDate As String
            strDate = CStr(MapNull(vFieldVal, ""))
            ' A parseable date is shown as day, full month name and four-digit year; any other
            ' text, including empty, is shown unchanged.
            If IsDate(strDate) Then strDate = VB6.Format(strDate, "dd mmmm yyyy")
            oCntl.Text = strDate
          ElseIf oCField.EditMethod = enumEditMethod.eFileLoadAndSaveToMetabaseTable Or oCField.EditMethod = enumEditMethod.eReadOnlyThumbnail Then
            ' The image is loaded only when the column is not DBNull. The column is read directly
            ' here even when SQLCESVD is on.
            If Not IsDBNull(oBrow.RawData.Fields(oCField.Name).Value) Then
              BlobToPictureControl(oBrow.RawData.Fields(oCField.Name).Value, oCntl)
            End If
            ' Switching AutoSize off and on makes the control recompute its size for the image
            ' just loaded, even if AutoSize was already True.
            oCntl.AutoSize = False
            oCntl.AutoSize = True
          ElseIf oCField.EditMethod = enumEditMethod.eNotUsed60_eRichGroupByScript Then
            If (TypeOf oCntl Is System.Windows.Forms.RichTextBox) Then
              CType(oCntl, System.Windows.Forms.RichTextBox).Rtf = GetEvdaviaScriptRTF(CStr(MapNull(vFieldVal, "")))
            End If
            ' The tooltip shows at most the first 255 characters of the rendered text.
            ToolTip1.SetToolTip(oCntl, Microsoft.VisualBasic.Left(oCntl.Text, 255))

          ElseIf oCField.EditMethod = enumEditMethod.eNotUsed61_eRichGroupByScript Then

            If (TypeOf oCntl Is System.Windows.Forms.RichTextBox) Then
              CType(oCntl, System.Windows.Forms.RichTextBox).Rtf = GetSQLRTF(CStr(MapNull(vFieldVal, "")))
            End If
            ToolTip1.SetToolTip(oCntl, Microsoft.VisualBasic.Left(oCntl.Text, 255))

          Else
            ' All remaining methods show the value as text, with Null shown as an empty string.
            oCntl.Text = CStr(MapNull(vFieldVal, ""))
          End If

          ' Only the two placeholder methods keep their previous Value, since their control shows
          ' a notice rather than the record.
          If oCField.EditMethod <> enumEditMethod.eSettingFromMetabase And oCField.EditMethod <> enumEditMethod.eTransformationToMetabase Then
            oCField.Value = vFieldVal
          End If

          oCntl.Tag = iLoop

          ' These methods get a read-only rich or plain text box. eFile,
          ' eFileSaveActionButtonAsPassword, eEmailAddressAndLDAP, eDateGroupByYear,
          ' eExtendedFolderBrowserDialogHelper, eTemplate-free list aside, also receive the side
          ' button added after this If chain.
          If oCField.EditMethod = enumEditMethod.eFile Or
               oCField.EditMethod = enumEditMethod.eTextDisplayDenyInputComputeOnGet Or
               oCField.EditMethod = enumEditMethod.eAccessLogAudit Or
               oCField.EditMethod = enumEditMethod.eFileSaveActionButtonAsPassword Or
               oCField.EditMethod = enumEditMethod.eEmailAddressAndLDAP Or
               oCField.EditMethod = enumEditMethod.eSQLBasedScript Or
               oCField.EditMethod = enumEditMethod.eSettingFromMetabase Or
               oCField.EditMethod = enumEditMethod.eTransformationToMetabase Or
               oCField.EditMethod = enumEditMethod.eTemplate Or
               oCField.EditMethod = enumEditMethod.eTemplateWithSQLEdit Or
               oCField.EditMethod = enumEditMethod.eDateGroupByYear Or
               oCField.EditMethod = enumEditMethod.eExtendedFolderBrowserDialogHelper Then
            If TypeOf oCntl Is System.Windows.Forms.RichTextBox Then
              CType(oCntl, System.Windows.Forms.RichTextBox).ReadOnly = True
            ElseIf TypeOf oCntl Is System.Windows.Forms.TextBox Then
              CType(oCntl, System.Windows.Forms.TextBox).ReadOnly = True
            End If
          End If

          ' Nearly the same read-only set gets the session theme colour as background.
          ' eEmailAddressAndLDAP is left out because it was coloured above, and the two metabase
          ' placeholders also get red text.
          If oCField.EditMethod = enumEditMethod.eTextDisplayDenyInputComputeOnGet Or
               oCField.EditMethod = enumEditMethod.eAccessLogAudit Or
               oCField.EditMethod = enumEditMethod.eFile Or
               oCField.EditMethod = enumEditMethod.eFileSaveActionButtonAsPassword Or
               oCField.EditMethod = enumEditMethod.eSQLBasedScript Or
               oCField.EditMethod = enumEditMethod.eSettingFromMetabase Or
               oCField.EditMethod = enumEditMethod.eTransformationToMetabase Or
               oCField.EditMethod = enumEditMethod.eTemplate Or
               oCField.EditMethod = enumEditMethod.eTemplateWithSQLEdit Or
               oCField.EditMethod = enumEditMethod.eDateGroupByYear Or
               oCField.EditMethod = enumEditMethod.eExtendedFolderBrowserDialogHelper Then
            clrTheme = System.Drawing.ColorTranslator.FromOle(CInt(GSesh.Item("ThemeColor")))
            oCntl.BackColor = clrTheme
            If oCField.EditMethod = enumEditMethod.eSettingFromMetabase Or oCField.EditMethod = enumEditMethod.eTransformationToMetabase Then oCntl.ForeColor = System.Drawing.Color.Red
          End If


          If oCField.EditMethod = enumEditMethod.eAccessLogAudit Or oCField.EditMethod = enumEditMethod.eKeyValue Or
                  oCField.EditMethod = enumEditMethod.eXMLBasedScript Or oCField.EditMethod = enumEditMethod.eSQLBasedScript Or
                  oCField.EditMethod = enumEditMethod.eDocumentWhereClause Or oCField.EditMethod = enumEditMethod.eTemplate Or
                  oCField.EditMethod = enumEditMethod.eTemplateWithSQLEdit Then
            ' Scripts, key-value, audit, where-clause and template fields are made six times the
            ' template height. For example, a 300-twip box becomes 1800 twips tall.
            oCntl.Height = TwipsToPixelsY(6 * PixelsToTwipsY(oCntl.Height))
          End If


          ' The input control becomes the anchor for the next field's label.
          oLastCntl = Me.CacheScroll(oCntl)


        ElseIf oCField.EditMethod = enumEditMethod.eBoolean Then
          ' Null or empty values are treated as False so CBool below cannot fail on them.
          If MapNull(vFieldVal, "").ToString = "" Then
            vFieldVal = False
          End If

          Me.chkField.Load(CShort(Me.chkField.UBound + 1))
          oCntl = Me.chkField(Me.chkField.UBound)
          ' The checkbox shares its label's Top, so it sits on the same row rather than below it.
          oCntl.Top = TwipsToPixelsY(PixelsToTwipsY(oLastCntl.Top))

          ' CBool(True) gives CInt -1, negated to 1 (Checked); False gives 0 (Unchecked).
          CType(oCntl, System.Windows.Forms.CheckBox).CheckState = -CInt(CBool(vFieldVal))

          oCField.Value = vFieldVal
          oCntl.Tag = iLoop
          oLastCntl = Me.CacheScroll(oCntl)

        ElseIf oCField.EditMethod = enumEditMethod.eExclusiveCombo Or oCField.EditMethod = enumEditMethod.eExclusiveIDComboWithDescriptionLookup Then

          ' Exclusive combos list ComboDescArray entries and carry the matching ComboIDArray entry
          ' as item data at the same index.
          Me.cboField.Load(CShort(Me.cboField.UBound + 1))
          oCntl = Me.cboField(Me.cboField.UBound)
          oCntl.Top = TwipsToPixelsY((PixelsToTwipsY(oLastCntl.Top) + PixelsToTwipsY(oLastCntl.Height)) + 10)

          ' Stays -1 (no selection) when no ID matches the stored value; when several IDs match,
          ' the last one wins.
          lngSelIndex = -1

          For lngIndex = LBound(oCField.ComboIDArray) To UBound(oCField.ComboIDArray)
            oCmb = TryCast(oCntl, System.Windows.Forms.ComboBox)
            If oCmb Is Nothing Then Continue For

            oCmb.Items.Add(oCField.ComboDescArray(lngIndex))
            SetItemData(oCmb, lngIndex, oCField.ComboIDArray(lngIndex))

            ' When both the stored value and the ID are numeric they are compared as Integers, so
            ' a stored "3" matches ID 3.
            If IsNumeric(oBrow.RawData.Fields(oCField.Name).Value) And IsNumeric(oCField.ComboIDArray(lngIndex)) Then
              oItemData = CInt(oBrow.RawData.Fields(oCField.Name).Value)
              If oItemData = CInt(oCField.ComboIDArray(lngIndex)) Then
                lngSelIndex = lngIndex
              End If
            Else
              oItemData = oBrow.RawData.Fields(oCField.Name).Value

              If Not (IsDBNull(oItemData)) Then
                ' Otherwise the values are compared directly, but only when the stored value is
                ' not Null and not a non-numeric value being checked against a numeric ID. This
                ' lets string IDs match string values.
                If Not (Not IsNumeric(oItemData) And IsNumeric(oCField.ComboIDArray(lngIndex))) Then
                  'Also handle strings here
                  If oItemData = oCField.ComboIDArray(lngIndex) Then
                    lngSelIndex = lngIndex
                  End If
                End If
              End If
            End If
          Next lngIndex

          'Set the selection
          CType(oCntl, System.Windows.Forms.ComboBox).SelectedIndex = lngSelIndex

          Dim szIDInfo As String = CStr(MapNull(oBrow.RawData.Fields(oCField.Name).Value, ""))
          ' A non-empty stored ID is shown through the OBJ_TOOLTIP text; an empty or Null one
          ' shows HEAD_NO_SELECT.
          ToolTip1.SetToolTip(oCntl, If(szIDInfo > "", GLL("OBJ_TOOLTIP", New Object() {szIDInfo}), GLL("HEAD_NO_SELECT", Nothing)))
          ' Description-lookup combos are displayed only: disabled and drawn in the theme colour.
          If oCField.EditMethod = enumEditMethod.eExclusiveIDComboWithDescriptionLookup Then
            oCntl.Enabled = False
            clrTheme = System.Drawing.ColorTranslator.FromOle(CInt(GSesh.Item("ThemeColor")))
            oCntl.BackColor = clrTheme
          End If

          ' Derived "ME." fields keep the derived value; all others store the raw column value,
          ' including Null.
          oCField.Value = IIf(bFromFind, vFieldVal, oBrow.RawData.Fields(oCField.Name).Value)
          oCntl.Tag = iLoop
          oLastCntl = Me.CacheScroll(oCntl)
        ElseIf oCField.EditMethod = enumEditMethod.eExclusiveLookupCombo Then

          ' Lookup combos start with no items and no selection; the raw value is shown as the
          ' combo's text.
          Me.cboLookup.Load(CShort(Me.cboLookup.UBound + 1))
          oCntl = Me.cboLookup(Me.cboLookup.UBound)
          oCntl.Top = TwipsToPixelsY((PixelsToTwipsY(oLastCntl.Top) + PixelsToTwipsY(oLastCntl.Height)) + 10)

          lngSelIndex = -1

          CType(oCntl, System.Windows.Forms.ComboBox).SelectedIndex = lngSelIndex
          Dim strLookupID As String = CStr(MapNull(oBrow.RawData.Fields(oCField.Name).Value, ""))
          ' An empty or Null ID shows HEAD_NO_SELECT as the tooltip.
          ToolTip1.SetToolTip(oCntl, If(strLookupID > "", "Selected ID : " & strLookupID, GLL("HEAD_NO_SELECT", Nothing)))
          oCntl.Text = CStr(MapNull(oBrow.RawData.Fields(oCField.Name).Value, ""))

          oCField.Value = IIf(bFromFind, vFieldVal, oBrow.RawData.Fields(oCField.Name).Value)

          oCntl.Tag = iLoop

          ' moLookupArray grows by one column per lookup field. The first lookup creates bounds
          ' (2,0) and a second one makes them (2,1). Only the last dimension is extended, as ReDim
          ' Preserve requires.
          If IsArray(moLookupArray) Then
            ReDim Preserve moLookupArray(2, UBound(moLookupArray, 2) + 1)
          Else
            ReDim moLookupArray(2, 0)
          End If

          ' Each column holds the field position (matching the control's Tag), the browsable
          ' object, and its ID at the time of display.
          Dim Index As Int16 = CShort(UBound(moLookupArray, 2))
          moLookupArray(0, Index) = iLoop 'the control index of the txtField in the array form's colletion
          moLookupArray(1, Index) = oBrow 'The object referred to by the look-up
          moLookupArray(2, Index) = oBrow.ID 'the incoming ID of the record referred to by the lookup combo box

          oLastCntl = Me.CacheScroll(oCntl)

        ElseIf oCField.EditMethod = enumEditMethod.eMultiSelect Then

          ' Multi-select fields get a single-column list view whose items carry the IDs in Tag; no
          ' item is selected from the stored value here.
          Me.lstField.Load(CShort(Me.lstField.UBound + 1))
          oLst = Me.lstField(Me.lstField.UBound)
          oLst.Columns.Add("Item")
          For lngIndex = LBound(oCField.ComboIDArray) To UBound(oCField.ComboIDArray)
            Dim newLstItem As ListViewItem = oLst.Items.Add(oCField.ComboDescArray(lngIndex))
            newLstItem.Tag = oCField.ComboIDArray(lngIndex)
          Next lngIndex
          oLst = Nothing
          oCntl = Me.lstField(Me.lstField.UBound)
          oCntl.Top = TwipsToPixelsY((PixelsToTwipsY(oLastCntl.Top) + PixelsToTwipsY(oLastCntl.Height)) + 10)
          oCntl.Height = TwipsToPixelsY(6 * PixelsToTwipsY(oCntl.Height))
          oCntl.Tag = iLoop
          oLastCntl = Me.CacheScroll(oCntl)
          ' The raw column value is stored even for derived "ME." fields.
          oCField.Value = oBrow.RawData.Fields(oCField.Name).Value


        ElseIf oCField.EditMethod = enumEditMethod.eExec Then

          ' Exec fields get a button on the label's row, captioned with the alias. Unlike other
          ' controls, its Tag holds the field name, not the position.
          Me.cmdExec.Load(CShort(Me.cmdExec.UBound + 1))
          oCntl = Me.cmdExec(Me.cmdExec.UBound)
          oCntl.Top = TwipsToPixelsY(PixelsToTwipsY(oLastCntl.Top))

          oCntl.Text = oCField.Alias
          oCntl.Tag = oCField.Name
          ' Brought to the front so the label loaded at the same Top does not cover it.
          oCntl.BringToFront()

          oLastCntl = Me.CacheScroll(oCntl)

        End If

        ' These methods get a side button next to their input. Checkboxes, exclusive combos,
        ' multi-select lists and exec buttons never reach here, so oCntl is the control loaded for
        ' this field.
        If oCField.EditMethod = enumEditMethod.eFile Or oCField.EditMethod = enumEditMethod.eFileSaveAction Or
            oCField.EditMethod = enumEditMethod.eFileSaveActionButtonAsPassword Or oCField.EditMethod = enumEditMethod.eFileLoadAndSaveToMetabaseTable Or
            oCField.EditMethod = enumEditMethod.eEmailAddressAndLDAP Or oCField.EditMethod = enumEditMethod.eFolder Or
            oCField.EditMethod = enumEditMethod.eExtendedFolderBrowserDialogHelper Or oCField.EditMethod = enumEditMethod.eFunctionBuilder Or
            oCField.EditMethod = enumEditMethod.eDateGroupByYear Or oCField.EditMethod = enumEditMethod.eODBCDataSources Or
            oCField.EditMethod = enumEditMethod.eTextStringWithMandatoryValueFromList Or oCField.EditMethod = enumEditMethod.eAutoIncrementWithEncryptedPassword Or
            oCField.EditMethod = MAX_SUPPORTED_CONSOLE_EDIT_METHOD Or oCField.EditMethod = enumEditMethod.ePVSDatabase Or
            oCField.EditMethod = enumEditMethod.eOLAPDatabase Or oCField.EditMethod = enumEditMethod.eNewGuid Or
            oCField.EditMethod = enumEditMethod.eExclusiveLookupCombo Or oCField.EditMethod = enumEditMethod.eMachine Or
            oCField.EditMethod = enumEditMethod.eGroupingWithinGroup Or oCField.EditMethod = enumEditMethod.eDocumentWhereClause Or
            oCField.EditMethod = enumEditMethod.eNotUsed60_eRichGroupByScript Or oCField.EditMethod = enumEditMethod.eNotUsed61_eRichGroupByScript Or
            oCField.EditMethod = enumEditMethod.eSQLEditor Then

          ' The side button takes the input's Top and shares its Tag position.
          Me.cmdField.Load(CShort(Me.cmdField.UBound + 1))
          oFntl = Me.cmdField(Me.cmdField.UBound)
          oFntl.Top = TwipsToPixelsY(PixelsToTwipsY(oCntl.Top))
          ' The input is narrowed by the button width, but not below 0. For example, a 3000-twip
          ' box with a 400-twip button becomes 2600 twips wide and the button starts at Left +
          ' 2600.
          oCntl.Width = TwipsToPixelsX(IIf(PixelsToTwipsX(oCntl.Width) - PixelsToTwipsX(oFntl.Width) > 0, PixelsToTwipsX(oCntl.Width) - PixelsToTwipsX(oFntl.Width), 0))
          oFntl.Left = TwipsToPixelsX(PixelsToTwipsX(oCntl.Left) + PixelsToTwipsX(oCntl.Width))
          oFntl.Tag = iLoop
          oFntl.BringToFront()
          oFntl.Visible = Not oCField.Advanced

          ' Lookup combos get a second button to the right of the first, and the combo is narrowed
          ' again by that button's width.
          If oCField.EditMethod = enumEditMethod.eExclusiveLookupCombo Then
            Me.cmdSelectSysVar.Load(CShort(Me.cmdSelectSysVar.UBound + 1))
            oCmd = Me.cmdSelectSysVar(Me.cmdSelectSysVar.UBound)
            oCmd.Top = TwipsToPixelsY(PixelsToTwipsY(oCntl.Top))
            oCntl.Width = TwipsToPixelsX(IIf(PixelsToTwipsX(oCntl.Width) - PixelsToTwipsX(oCmd.Width) > 0, PixelsToTwipsX(oCntl.Width) - PixelsToTwipsX(oCmd.Width), 0))
            oCmd.Left = TwipsToPixelsX(PixelsToTwipsX(oFntl.Left) + PixelsToTwipsX(oFntl.Width))
            oCmd.Tag = iLoop
            oCmd.BringToFront()
            oCmd.Visible = Not oCField.Advanced

          End If
          With oCField

            ' Switch returns the prompt paired with the first true condition. If none matches it
            ' returns Null, which MapNull turns into an empty tooltip. eFile and eFileSaveAction
            ' share a prompt, and so do eODBCDataSources and
            ' eTextStringWithMandatoryValueFromList.
            ToolTip1.SetToolTip(oFntl, CStr(MapNull(Switch(
              .EditMethod = enumEditMethod.eFile, GLL("PROMPT_SELECT_FILE", Nothing),
              .EditMethod = enumEditMethod.eFileSaveAction, GLL("PROMPT_SELECT_FILE", Nothing),
              .EditMethod = enumEditMethod.eFileSaveActionButtonAsPassword, GLL("PROMPT_SELECT_BIN_FILE", Nothing),
              .EditMethod = enumEditMethod.eEmailAddressAndLDAP, GLL("PROMPT_LAUNCH_BROWSER", Nothing),
              .EditMethod = enumEditMethod.eFolder, GLL("PROMPT_SELECT_DIR", Nothing),
              .EditMethod = enumEditMethod.eExtendedFolderBrowserDialogHelper, GLL("PROMPT_SELECT_DIR", Nothing),
              .EditMethod = enumEditMethod.eFunctionBuilder, GLL("ADDIN_FUNC_BUILDER", Nothing),
              .EditMethod = enumEditMethod.eDateGroupByYear, GLL("SELECT_DATE", Nothing),
              .EditMethod = enumEditMethod.eODBCDataSources, GLL("PROMPT_SELECT_DSN", Nothing),
              .EditMethod = enumEditMethod.eTextStringWithMandatoryValueFromList, GLL("PROMPT_SELECT_DSN", Nothing),
              .EditMethod = enumEditMethod.eAutoIncrementWithEncryptedPassword, GLL("PROMPT_SELECT_MYOB_DRIVER", Nothing),
              .EditMethod = MAX_SUPPORTED_CONSOLE_EDIT_METHOD, GLL("PROMPT_SELECT_TEXT_FILE_VALUE", Nothing),
              .EditMethod = enumEditMethod.ePVSDatabase, GLL("PROMPT_SELECT_PVS_DB", Nothing),
              .EditMethod = enumEditMethod.eMachine, GLL("PROMPT_SELECT_MACHINE", Nothing),
              .EditMethod = enumEditMethod.eOLAPDatabase, GLL("SELECT_OLAPDB_NAME", Nothing),
              .EditMethod = enumEditMethod.eNewGuid, GLL("GEN_NEW_GUID", Nothing),
              .EditMethod = enumEditMethod.eExclusiveLookupCombo, GLL("SELECT_LOOKUP_VAL", Nothing),
              .EditMethod = enumEditMethod.eFileLoadAndSaveToMetabaseTable, GLL("PROMPT_SELECT_PIC_FILE", Nothing),
              .EditMethod = enumEditMethod.eSQLEditor, GLL("SELECT_DATABASES", Nothing),
              IsIn(New Object() {enumEditMethod.eGroupingWithinGroup, enumEditMethod.eDocumentWhereClause, CShort(enumEditMethod.eNotUsed60_eRichGroupByScript), CShort(enumEditMethod.eNotUsed61_eRichGroupByScript)}, .EditMethod), GLL("EDIT_SQL", Nothing)), "")))
          End With
        End If

        With oCntl
          ' Advanced fields hide their input as well as their label and buttons.
          .Visible = Not oCField.Advanced
        End With

        If oCField.Advanced Then lngAdvancedCount = lngAdvancedCount + 1

        iLoop = iLoop + 1
      Next
    End If

    ' The advanced toggle appears only when at least one field is advanced.
    If lngAdvancedCount > 0 Then
      chkShowAdvanced.Visible = True
      If mblnShowAdvanedSelected Then
        ' Setting Unchecked first means the switch to Checked is a real state change, so its
        ' change handler runs even if the box was already checked.
        chkShowAdvanced.CheckState = System.Windows.Forms.CheckState.Unchecked
        chkShowAdvanced.CheckState = System.Windows.Forms.CheckState.Checked
      Else
        chkShowAdvanced.CheckState = System.Windows.Forms.CheckState.Unchecked
      End If

      'don't allow it to be selected or unselected in stand alone mode... (advanced settings here might screw up the licensing)
      If AssertEvdaviaExpressFeature(eExpressDisabled.eDisShowAdvanced, False) Then
        ' When the express feature check returns True, the toggle is locked and its caption
        ' replaced with the not-available text.
        chkShowAdvanced.Enabled = False
        chkShowAdvanced.Text = GLL("SHOW_ADV_NOT_AVAIL", Nothing)
      End If

    Else
      chkShowAdvanced.Visible = False
    End If

    'store total height
    fraEdit.Height = TwipsToPixelsY(PixelsToTwipsY(oLastCntl.Top) + PixelsToTwipsY(oLastCntl.Height) + 100)
    ' The frame's final height is the tab content area from RadPageViewHelper; the stacked bottom
    ' of the fields is kept in mlngLastPropBottom further down.
    fraEdit.Height = RadPageViewHelper.GetContentAreaHeight(tabEdit)

    If (TypeOf oBrow Is IDescribable) Then
      ' The description label is hidden in both branches; for describable objects its text is
      ' still set and passed to ToolHelp.
      lblDesc.Visible = False
      oIDescribable = oBrow
      lblDesc.Text = CStr(oIDescribable.Description)
      ToolHelp(CStr(oIDescribable.Description))

      'fit to bottom, if there is one
      lblDesc.Top = TwipsToPixelsY(PixelsToTwipsY(fraEdit.Height) - PixelsToTwipsY(lblDesc.Height))

    Else
      lblDesc.Visible = False
    End If

    With Me.scrProps
      .Minimum = EditScrollMin
      ' A WinForms scroll bar can only be scrolled up to Maximum - LargeChange + 1, so adding
      ' LargeChange - 1 makes EditScrollMax reachable. For example, a max of 500 with LargeChange
      ' 100 sets Maximum to 599.
      .Maximum = EditScrollMax + .LargeChange - 1
      ' Scrolling is disabled when there is nothing to scroll.
      .Enabled = EditScrollMax <> 0
    End With

    ' The scrolling frame covers the scroll range plus the height of the last control.
    fraScroll.Height = EditScrollMax + oLastCntl.Height

    ' Applies the current scroll position and then the frame layout to the newly created controls.
    Call scrProps_Change(0)
    Call fraEdit_Resize()

    'needed for adding finds
    mlngLastPropBottom = oLastCntl.Top + oLastCntl.Height

    mblnNotInEdit = False

    Exit Sub
' Error 3265 is reported through HandleMissingMetabaseFieldError with the current field name, or
' "UNKNOWN" before any field was reached. Every other error is re-raised with its original
' details. In both cases mblnNotInEdit is left True.
ERROR_HANDLER:
    If Err.Number = 3265 Then
      HandleMissingMetabaseFieldError(3265, IIf(oCField Is Nothing, "UNKNOWN", oCField.Name))
    Else
      Err.Raise(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext)
    End If
  End Sub
End Class
