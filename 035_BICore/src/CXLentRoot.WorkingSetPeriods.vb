' Builds a read-only text listing of the working-set placeholder values currently held by GSesh,
' one "key = value" line for each placeholder that has a value. The property reads nothing else
' from the instance, and every value comes from a GSesh lookup keyed by a token wrapped in @
' signs. Keys are checked in a fixed order: four single settings, then three blocks of thirteen
' numbered period keys, then twenty numbered variable keys. Because of that fixed order, the
' output order never depends on which values happen to be set.
Imports PLLIB
Imports ADODB
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Telerik.WinControls.UI

Partial Public Class CXLentRoot : Implements IBrowsable, IAddChildren, IEditable, IDisplay, ICustomMethods, IPasteInto, IMessageBoard, IPermissionCheck, ISnapChooseIcon, ISignalUI
    ''==================================================================================================================================================
    Public ReadOnly Property WorkingSetPeriodVariables As String
        Get
            ' Starts empty, so when no key has a value the property returns an empty string rather
            ' than Nothing.
            Dim retval As String = ""
            ' Each test compares the lookup result with the empty string, so only keys with
            ' non-empty text are written, and an empty key is skipped without leaving a blank
            ' line. The value is fetched a second time for the output, and each line ends with
            ' vbCrLf, including the last. Example: with only @WS_AUDIT_YEAR@ holding "A" and
            ' @WS_PER1@ holding "B", the result is "@WS_AUDIT_YEAR@ = A" & vbCrLf & "@WS_PER1@ =
            ' B" & vbCrLf.
            If (GSesh("@WS_AUDIT_YEAR@") > "") Then retval &= "@WS_AUDIT_YEAR@" & " = " & (GSesh("@WS_AUDIT_YEAR@")) & vbCrLf
            If (GSesh("@WS_MAIN_ACC_CHARS@") > "") Then retval &= "@WS_MAIN_ACC_CHARS@" & " = " & (GSesh("@WS_MAIN_ACC_CHARS@")) & vbCrLf
            If (GSesh("@WS_DERIVE_RETINC@") > "") Then retval &= "@WS_DERIVE_RETINC@" & " = " & (GSesh("@WS_DERIVE_RETINC@")) & vbCrLf
            ' @WS_LANG_ID@ is the last of the four single settings, which come before all numbered
            ' blocks when set.
            If (GSesh("@WS_LANG_ID@") > "") Then retval &= "@WS_LANG_ID@" & " = " & (GSesh("@WS_LANG_ID@")) & vbCrLf
            ' The thirteen current-period keys run from @WS_PER1@ to @WS_PER13@ in numeric order.
            ' The number is part of the key text, and the lines are written in code order rather
            ' than sorted, so @WS_PER10@ follows @WS_PER9@.
            If (GSesh("@WS_PER1@") > "") Then retval &= "@WS_PER1@" & " = " & (GSesh("@WS_PER1@")) & vbCrLf
            If (GSesh("@WS_PER2@") > "") Then retval &= "@WS_PER2@" & " = " & (GSesh("@WS_PER2@")) & vbCrLf
            If (GSesh("@WS_PER3@") > "") Then retval &= "@WS_PER3@" & " = " & (GSesh("@WS_PER3@")) & vbCrLf
            If (GSesh("@WS_PER4@") > "") Then retval &= "@WS_PER4@" & " = " & (GSesh("@WS_PER4@")) & vbCrLf
            If (GSesh("@WS_PER5@") > "") Then retval &= "@WS_PER5@" & " = " & (GSesh("@WS_PER5@")) & vbCrLf
            If (GSesh("@WS_PER6@") > "") Then retval &= "@WS_PER6@" & " = " & (GSesh("@WS_PER6@")) & vbCrLf
            If (GSesh("@WS_PER7@") > "") Then retval &= "@WS_PER7@" & " = " & (GSesh("@WS_PER7@")) & vbCrLf
            If (GSesh("@WS_PER8@") > "") Then retval &= "@WS_PER8@" & " = " & (GSesh("@WS_PER8@")) & vbCrLf
            If (GSesh("@WS_PER9@") > "") Then retval &= "@WS_PER9@" & " = " & (GSesh("@WS_PER9@")) & vbCrLf
            If (GSesh("@WS_PER10@") > "") Then retval &= "@WS_PER10@" & " = " & (GSesh("@WS_PER10@")) & vbCrLf
            If (GSesh("@WS_PER11@") > "") Then retval &= "@WS_PER11@" & " = " & (GSesh("@WS_PER11@")) & vbCrLf
            If (GSesh("@WS_PER12@") > "") Then retval &= "@WS_PER12@" & " = " & (GSesh("@WS_PER12@")) & vbCrLf
            If (GSesh("@WS_PER13@") > "") Then retval &= "@WS_PER13@" & " = " & (GSesh("@WS_PER13@")) & vbCrLf
            ' The @WS_PRIOR…@ block mirrors the period block with thirteen keys. A gap such as an
            ' unset @WS_PRIOR5@ drops only that line, and later keys still appear.
            If (GSesh("@WS_PRIOR1@") > "") Then retval &= "@WS_PRIOR1@" & " = " & (GSesh("@WS_PRIOR1@")) & vbCrLf
            If (GSesh("@WS_PRIOR2@") > "") Then retval &= "@WS_PRIOR2@" & " = " & (GSesh("@WS_PRIOR2@")) & vbCrLf
            If (GSesh("@WS_PRIOR3@") > "") Then retval &= "@WS_PRIOR3@" & " = " & (GSesh("@WS_PRIOR3@")) & vbCrLf
            If (GSesh("@WS_PRIOR4@") > "") Then retval &= "@WS_PRIOR4@" & " = " & (GSesh("@WS_PRIOR4@")) & vbCrLf
            If (GSesh("@WS_PRIOR5@") > "") Then retval &= "@WS_PRIOR5@" & " = " & (GSesh("@WS_PRIOR5@")) & vbCrLf
            If (GSesh("@WS_PRIOR6@") > "") Then retval &= "@WS_PRIOR6@" & " = " & (GSesh("@WS_PRIOR6@")) & vbCrLf
            If (GSesh("@WS_PRIOR7@") > "") Then retval &= "@WS_PRIOR7@" & " = " & (GSesh("@WS_PRIOR7@")) & vbCrLf
            If (GSesh("@WS_PRIOR8@") > "") Then retval &= "@WS_PRIOR8@" & " = " & (GSesh("@WS_PRIOR8@")) & vbCrLf
            If (GSesh("@WS_PRIOR9@") > "") Then retval &= "@WS_PRIOR9@" & " = " & (GSesh("@WS_PRIOR9@")) & vbCrLf
            If (GSesh("@WS_PRIOR10@") > "") Then retval &= "@WS_PRIOR10@" & " = " & (GSesh("@WS_PRIOR10@")) & vbCrLf
            If (GSesh("@WS_PRIOR11@") > "") Then retval &= "@WS_PRIOR11@" & " = " & (GSesh("@WS_PRIOR11@")) & vbCrLf
            If (GSesh("@WS_PRIOR12@") > "") Then retval &= "@WS_PRIOR12@" & " = " & (GSesh("@WS_PRIOR12@")) & vbCrLf
            If (GSesh("@WS_PRIOR13@") > "") Then retval &= "@WS_PRIOR13@" & " = " & (GSesh("@WS_PRIOR13@")) & vbCrLf

            ' The @WS_PRIOR_PRIOR…@ block is a third set of thirteen keys whose names begin with
            ' the same @WS_PRIOR text as the block above. Each line carries the full key including
            ' the closing @, which keeps @WS_PRIOR1@ and @WS_PRIOR_PRIOR1@ distinct in the output.
            If (GSesh("@WS_PRIOR_PRIOR1@") > "") Then retval &= "@WS_PRIOR_PRIOR1@" & " = " & (GSesh("@WS_PRIOR_PRIOR1@")) & vbCrLf
            If (GSesh("@WS_PRIOR_PRIOR2@") > "") Then retval &= "@WS_PRIOR_PRIOR2@" & " = " & (GSesh("@WS_PRIOR_PRIOR2@")) & vbCrLf
            If (GSesh("@WS_PRIOR_PRIOR3@") > "") Then retval &= "@WS_PRIOR_PRIOR3@" & " = " & (GSesh("@WS_PRIOR_PRIOR3@")) & vbCrLf
            If (GSesh("@WS_PRIOR_PRIOR4@") > "") Then retval &= "@WS_PRIOR_PRIOR4@" & " = " & (GSesh("@WS_PRIOR_PRIOR4@")) & vbCrLf
            If (GSesh("@WS_PRIOR_PRIOR5@") > "") Then retval &= "@WS_PRIOR_PRIOR5@" & " = " & (GSesh("@WS_PRIOR_PRIOR5@")) & vbCrLf
            If (GSesh("@WS_PRIOR_PRIOR6@") > "") Then retval &= "@WS_PRIOR_PRIOR6@" & " = " & (GSesh("@WS_PRIOR_PRIOR6@")) & vbCrLf
            If (GSesh("@WS_PRIOR_PRIOR7@") > "") Then retval &= "@WS_PRIOR_PRIOR7@" & " = " & (GSesh("@WS_PRIOR_PRIOR7@")) & vbCrLf
            If (GSesh("@WS_PRIOR_PRIOR8@") > "") Then retval &= "@WS_PRIOR_PRIOR8@" & " = " & (GSesh("@WS_PRIOR_PRIOR8@")) & vbCrLf
            If (GSesh("@WS_PRIOR_PRIOR9@") > "") Then retval &= "@WS_PRIOR_PRIOR9@" & " = " & (GSesh("@WS_PRIOR_PRIOR9@")) & vbCrLf
            If (GSesh("@WS_PRIOR_PRIOR10@") > "") Then retval &= "@WS_PRIOR_PRIOR10@" & " = " & (GSesh("@WS_PRIOR_PRIOR10@")) & vbCrLf
            If (GSesh("@WS_PRIOR_PRIOR11@") > "") Then retval &= "@WS_PRIOR_PRIOR11@" & " = " & (GSesh("@WS_PRIOR_PRIOR11@")) & vbCrLf
            If (GSesh("@WS_PRIOR_PRIOR12@") > "") Then retval &= "@WS_PRIOR_PRIOR12@" & " = " & (GSesh("@WS_PRIOR_PRIOR12@")) & vbCrLf
            If (GSesh("@WS_PRIOR_PRIOR13@") > "") Then retval &= "@WS_PRIOR_PRIOR13@" & " = " & (GSesh("@WS_PRIOR_PRIOR13@")) & vbCrLf

            ' The variable block has twenty keys, @WS_VAR_1@ to @WS_VAR_20@, with an underscore
            ' before the number, unlike the period keys. To list another key, add a line at the
            ' position where it should appear, since nothing else in this property builds the
            ' list.
            If (GSesh("@WS_VAR_1@") > "") Then retval &= "@WS_VAR_1@" & " = " & (GSesh("@WS_VAR_1@")) & vbCrLf
            If (GSesh("@WS_VAR_2@") > "") Then retval &= "@WS_VAR_2@" & " = " & (GSesh("@WS_VAR_2@")) & vbCrLf
            If (GSesh("@WS_VAR_3@") > "") Then retval &= "@WS_VAR_3@" & " = " & (GSesh("@WS_VAR_3@")) & vbCrLf
            If (GSesh("@WS_VAR_4@") > "") Then retval &= "@WS_VAR_4@" & " = " & (GSesh("@WS_VAR_4@")) & vbCrLf
            If (GSesh("@WS_VAR_5@") > "") Then retval &= "@WS_VAR_5@" & " = " & (GSesh("@WS_VAR_5@")) & vbCrLf
            If (GSesh("@WS_VAR_6@") > "") Then retval &= "@WS_VAR_6@" & " = " & (GSesh("@WS_VAR_6@")) & vbCrLf
            If (GSesh("@WS_VAR_7@") > "") Then retval &= "@WS_VAR_7@" & " = " & (GSesh("@WS_VAR_7@")) & vbCrLf
            If (GSesh("@WS_VAR_8@") > "") Then retval &= "@WS_VAR_8@" & " = " & (GSesh("@WS_VAR_8@")) & vbCrLf
            If (GSesh("@WS_VAR_9@") > "") Then retval &= "@WS_VAR_9@" & " = " & (GSesh("@WS_VAR_9@")) & vbCrLf
            If (GSesh("@WS_VAR_10@") > "") Then retval &= "@WS_VAR_10@" & " = " & (GSesh("@WS_VAR_10@")) & vbCrLf
            If (GSesh("@WS_VAR_11@") > "") Then retval &= "@WS_VAR_11@" & " = " & (GSesh("@WS_VAR_11@")) & vbCrLf
            If (GSesh("@WS_VAR_12@") > "") Then retval &= "@WS_VAR_12@" & " = " & (GSesh("@WS_VAR_12@")) & vbCrLf
            If (GSesh("@WS_VAR_13@") > "") Then retval &= "@WS_VAR_13@" & " = " & (GSesh("@WS_VAR_13@")) & vbCrLf
            If (GSesh("@WS_VAR_14@") > "") Then retval &= "@WS_VAR_14@" & " = " & (GSesh("@WS_VAR_14@")) & vbCrLf
            If (GSesh("@WS_VAR_15@") > "") Then retval &= "@WS_VAR_15@" & " = " & (GSesh("@WS_VAR_15@")) & vbCrLf
            If (GSesh("@WS_VAR_16@") > "") Then retval &= "@WS_VAR_16@" & " = " & (GSesh("@WS_VAR_16@")) & vbCrLf
            If (GSesh("@WS_VAR_17@") > "") Then retval &= "@WS_VAR_17@" & " = " & (GSesh("@WS_VAR_17@")) & vbCrLf
            If (GSesh("@WS_VAR_18@") > "") Then retval &= "@WS_VAR_18@" & " = " & (GSesh("@WS_VAR_18@")) & vbCrLf
            If (GSesh("@WS_VAR_19@") > "") Then retval &= "@WS_VAR_19@" & " = " & (GSesh("@WS_VAR_19@")) & vbCrLf
            If (GSesh("@WS_VAR_20@") > "") Then retval &= "@WS_VAR_20@" & " = " & (GSesh("@WS_VAR_20@")) & vbCrLf

            ' The text is rebuilt on every read and nothing is cached, so it reflects the GSesh
            ' values at the moment of the call.
            Return retval

        End Get
    End Property

End Class
