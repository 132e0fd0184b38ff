' Represents one call to an add-in function as a single-row item that can be browsed and edited,
' with the call held as text of the form DLL.Class.Function(arg,arg). IBrowsable_Refresh parses
' that text and asks the add-in object for the function's parameter descriptions. It fills six
' parallel field arrays from them and builds a one-row in-memory recordset. IEditable_EditFields
' turns the same arrays into an edit-field collection kept in colEditFields; IEditable_Update,
' ApplyDefaults and ApplyExample read that collection, rebuild the call text and call
' IBrowsable_Refresh again. So Refresh must run before EditFields, and EditFields before Update or
' the custom methods, while the public list functions and the wizard help choose an add-in
' function to call.
Option Strict Off
Option Explicit On

Imports PLLIB
Imports ADODB
Imports ADOR

Public Class CDescribedMacro
    Implements IBrowsable
    Implements IEditable
    Implements ICustomMethods
    Implements ISignalUI

    Private Const THIS_CALL_PLACEHOLDER As String = "[___________________]"
    Private Const SPEED_UP_CHAR As String = "~" ' Used to tell the PlugPower to update the screen unlike normal operation.

    'local variable(s) to hold property value(s)
    Private rstData As ADOR.Recordset 'local copy

    'local variable(s) to hold property value(s)
    Private moParent As IBrowsable 'local copy
    Private moChildren As IBrowsable 'local copy
    Private moParentGroup As IBrowsable 'local copy
    'local variable to hold the IBrowsable.Level property value
    Private mlngExplorerLevel As Integer 'local copy

    Private moUI As Object

    ''' <summary>
    ''' Parallel arrays sharing one index: slot 0 is "id", slot 1 is "Name", and each slot from 2
    ''' onward is one add-in parameter, in the add-in's parameter order.
    ''' </summary>
    Private vntValues As Object
    Private vntFields As Object
    Private vntFieldTypes As Object
    Private vntFieldDefault As Object
    Private vntFieldExample As Object
    Private vntFieldLongDesc As Object

    ''' <summary>
    ''' Call text rebuilt by IEditable_Update from the split-out parts and the edited values before
    ''' it is stored in mstrPersistString.
    ''' </summary>
    Private mstrCallSyntax As String

    ''' <summary>
    ''' When set, the PersistString getter puts SPEED_UP_CHAR between PreCallString and the stored
    ''' call text.
    ''' </summary>
    Private mblnUseAddInSpeedUpChar As Boolean
    Private mstrPersistString As String

    ''' <summary>
    ''' Parts of the call text split out by IBrowsable_Refresh and joined back by IEditable_Update;
    ''' arrPlugFuncParams holds the written arguments in order, with escaped commas already
    ''' restored.
    ''' </summary>
    Private strPlugDLL As String
    Private strPlugClass As String
    Private strPlugFuncName As String
    Private arrPlugFuncParams As Object

    ''' <summary>
    ''' Count of the leading id and Name slots in the field arrays, so add-in parameter n (numbered
    ''' from 1) sits at index n + 1.
    ''' </summary>
    Private Const ADDITIONAL_FIELDS As Integer = 2
    Public PreCallString As String
    Public PostCallString As String

    ''' <summary>
    ''' Rebuilt on every read of IEditable_EditFields; ApplyDefaults and ApplyExample write into the
    ''' last-built collection, so it is Nothing until EditFields has been read once.
    ''' </summary>
    Private colEditFields As Collection ' collection of fields to use in editing
    ''' <summary>
    ''' Parallel lists of add-in DLL names and display names, loaded at construction and handed to
    ''' the wizard together.
    ''' </summary>
    Private marrAddInsDLLList As Object
    Private marrAddInsNames As Object

    Public ParentForm As Object

    ''' <summary>
    ''' Appends to both lists in one step so their indexes stay matched; the addition exists only in
    ''' this instance.
    ''' </summary>
    Public Sub AddPlugInModule(ByVal DLLName As String, ByVal AddInName As String, Optional ByVal AuthorisedKey As String = "")
        'Used when adding a new module to a PEW - in memory only, might not be persisted!!
        Me.marrAddInsDLLList = AddToArray(Me.marrAddInsDLLList, DLLName)
        Me.marrAddInsNames = AddToArray(Me.marrAddInsNames, AddInName)
    End Sub

    Public Property PersistString() As String
        Get
            ' Example: PreCallString "x", speed-up on, stored "A.B.F(1)" and PostCallString ";"
            ' read back as "x~A.B.F(1);". The setter stores the value as given, without stripping
            ' any wrappers.
            PersistString = PreCallString & IIf(mblnUseAddInSpeedUpChar, SPEED_UP_CHAR, "") & mstrPersistString & PostCallString
        End Get

        Set(ByVal Value As String)
            mstrPersistString = Value
        End Set
    End Property

    ''' <summary>
    ''' This and the other recordset-backed members need rstData, which exists only after
    ''' IBrowsable_Refresh has run.
    ''' </summary>
    Private ReadOnly Property IBrowsable_BOF() As Boolean Implements IBrowsable.BOF
        Get
            IBrowsable_BOF = rstData.BOF
        End Get
    End Property

    Private ReadOnly Property IBrowsable_Children() As IBrowsable Implements IBrowsable.Children
        Get

        End Get
    End Property

    Private ReadOnly Property IBrowsable_Item(ByVal Name As String) As Object Implements IBrowsable.Item
        Get

        End Get
    End Property

    Private ReadOnly Property IBrowsable_EOF() As Boolean Implements IBrowsable.EOF
        Get
            IBrowsable_EOF = rstData.EOF
        End Get
    End Property

    Private ReadOnly Property IBrowsable_ID() As Integer Implements IBrowsable.ID
        Get
            ' Reads the "id" column, which Refresh sets to 1 on the single row; ADO matches field
            ' names without regard to case.
            IBrowsable_ID = rstData.Fields("ID").Value
        End Get
    End Property

    Private Property IBrowsable_Level() As Integer Implements IBrowsable.Level
        Get
            IBrowsable_Level = mlngExplorerLevel
        End Get
        Set(ByVal Value As Integer)
            mlngExplorerLevel = Value
        End Set
    End Property

    Private ReadOnly Property IBrowsable_Name() As String Implements IBrowsable.Name
        Get
            ' Holds text such as "Run - (MODULE: Lib.Cls)", built in Refresh from the parsed call.
            IBrowsable_Name = rstData.Fields("Name").Value
        End Get
    End Property

    ''' <summary>
    ''' True only for an empty recordset, where the cursor is at both BOF and EOF.
    ''' </summary>
    Private ReadOnly Property IBrowsable_NoData() As Boolean Implements IBrowsable.NoData
        Get
            'bi 1247
            IBrowsable_NoData = (rstData.EOF) And (rstData.BOF)
        End Get
    End Property

    Private Property IBrowsable_Parent() As IBrowsable Implements IBrowsable.Parent
        Get
            IBrowsable_Parent = moParent
        End Get
        Set(ByVal Value As IBrowsable)
            moParent = Value
        End Set
    End Property

    Private ReadOnly Property IBrowsable_RawData() As ADOR.Recordset Implements IBrowsable.RawData
        Get
            IBrowsable_RawData = rstData
        End Get
    End Property

    Private ReadOnly Property IBrowsable_TypeKEY() As String Implements IBrowsable.TypeKEY
        Get
            IBrowsable_TypeKEY = "DescribedMacro"
        End Get
    End Property

    Private ReadOnly Property IBrowsable_TypeName() As String Implements IBrowsable.TypeName
        Get
            IBrowsable_TypeName = "Add-In Function Call"
        End Get
    End Property

    Private ReadOnly Property ICustomMethods_MethodCallList() As Object Implements ICustomMethods.MethodCallList
        Get
            ' Keys match the Case labels in ICustomMethods_ExecMethod after lower-casing, and the
            ' list runs parallel to MethodDescList.
            ICustomMethods_MethodCallList = New Object() {"Defaults", "Example"}
        End Get
    End Property

    Private ReadOnly Property ICustomMethods_MethodDescList() As Object Implements ICustomMethods.MethodDescList
        Get
            ICustomMethods_MethodDescList = New Object() {"Fill in Defaults", "Fill in Example"}
        End Get
    End Property
    Private ReadOnly Property ICustomMethods_Item(ByVal Key As String) As stdole.StdPicture Implements ICustomMethods.Item
        Get

        End Get
    End Property
    Private ReadOnly Property ICustomMethods_UsesToolbar() As Boolean Implements ICustomMethods.UsesToolbar
        Get
            ICustomMethods_UsesToolbar = False
        End Get
    End Property


    ''' <summary>
    ''' Builds a fresh collection keyed by field name, with two dummy entries for the Defaults and
    ''' Example actions first and then one entry per field-array slot except "id". The resulting
    ''' 1-based order is defaults, example, Name, then the parameters, which is why IEditable_Update
    ''' starts reading at item 4.
    ''' </summary>
    Private ReadOnly Property IEditable_EditFields() As Collection Implements IEditable.EditFields
        Get

            colEditFields = New Collection

            colEditFields.Add(FieldFactory("defaults", "Fill in Defaults", 200, 10, enumEditMethod.DummyEdit, False, Nothing, Nothing, ""), "defaults")
            colEditFields.Add(FieldFactory("example", "Fill in Example", 200, 10, enumEditMethod.DummyEdit, False, Nothing, Nothing, ""), "example")

            Dim i As Integer

            For i = LBound(vntFields) To UBound(vntFields)

                ' Parameter slots get an editor chosen from the add-in's data type; the Name slot
                ' falls to the branch below and is added as NotUsed.
                If i >= ADDITIONAL_FIELDS Then
                    Select Case vntFieldTypes(i)
                        Case eParamEditTypes.ePPYesyNo
                            ' Yes/no parameters become a combo that stores "1" or "0" and shows
                            ' "Yes" or "No".
                            colEditFields.Add(FieldFactory(vntFields(i), _
                                                                         vntFields(i), _
                                                                         200, 255, enumEditMethod.Combo, _
                                                                         False, New Object() {"1", "0"}, _
                                                                         New Object() {"Yes", "No"}, ""), _
                                                          vntFields(i))
                        Case eParamEditTypes.ePPPositiveInteger
                            colEditFields.Add(FieldFactory(vntFields(i), _
                                                                         vntFields(i), _
                                                                         200, 255, enumEditMethod.NumericEdit, _
                                                                         False, Nothing, Nothing, ""), _
                                                          vntFields(i))
                        Case eParamEditTypes.ePPText
                            colEditFields.Add(FieldFactory(vntFields(i), _
                                                                         vntFields(i), _
                                                                         200, 255, enumEditMethod.TextEdit, _
                                                                         False, Nothing, Nothing, ""), _
                                                          vntFields(i))

                        ' Any other data type value is passed on as the edit method itself.
                        Case Else
                            colEditFields.Add(FieldFactory(vntFields(i), _
                              vntFields(i), _
                              200, 255, _
                              vntFieldTypes(i), _
                              False, Nothing, Nothing, ""), _
                            vntFields(i))

                    End Select

                ElseIf vntFields(i) <> "id" Then
                    ' Only slot 1, "Name", reaches here, because slot 0 is excluded by the "id"
                    ' test.
                    colEditFields.Add(FieldFactory(vntFields(i), _
                                                                 vntFields(i), _
                                                                 200, 255, _
                                                                 enumEditMethod.NotUsed, _
                                                                 False, Nothing, Nothing, ""), _
                                                  vntFields(i))
                End If
            Next i

            Return colEditFields

        End Get

    End Property

    Private Property ISignalUI_UI() As Object Implements ISignalUI.UI
        Get
            ISignalUI_UI = moUI
        End Get
        Set(ByVal Value As Object)
            moUI = Value
        End Set
    End Property


    Public Property UseAddInSpeedUpChar() As Boolean
        Get
            UseAddInSpeedUpChar = mblnUseAddInSpeedUpChar
        End Get
        Set(ByVal Value As Boolean)
            mblnUseAddInSpeedUpChar = Value
        End Set
    End Property


    ''' <summary>
    ''' Starts with an empty call text and the installed add-in lists; no recordset exists until
    ''' IBrowsable_Refresh runs.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()

        mstrPersistString = ""

        marrAddInsDLLList = PlugINDLLList()
        marrAddInsNames = PlugINDLLListNames()

        moUI = Nothing


    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub


    ''' <summary>
    ''' Closes the recordset only if it is open and ignores errors while releasing it.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        On Error Resume Next
        ' Release the recordset
        If Not rstData Is Nothing Then
            If rstData.State = ADOR.ObjectStateEnum.adStateOpen Then

                Call rstData.Close()

            End If
        End If

        rstData = Nothing

        moUI = Nothing
    End Sub
    Protected Overrides Sub Finalize()
        MyBase.Finalize()
        Class_Terminate_Renamed()
    End Sub
    ''' <summary>
    ''' Navigation passes straight to the recordset, which holds a single row after Refresh.
    ''' </summary>
    Private Sub IBrowsable_MoveFirst() Implements IBrowsable.MoveFirst
        rstData.MoveFirst()
    End Sub

    Private Sub IBrowsable_MoveLast() Implements IBrowsable.MoveLast
        rstData.MoveLast()
    End Sub

    Private Sub IBrowsable_MoveNext() Implements IBrowsable.MoveNext
        rstData.MoveNext()
    End Sub

    Private Sub IBrowsable_MovePrevious() Implements IBrowsable.MovePrevious

    End Sub

    ''' <summary>
    ''' Expects the stored call text as DLL.Class.Function(args), optionally followed by a
    ''' semicolon. With fewer than two dots, Left receives a negative length and raises an error.
    ''' </summary>
    Private Sub IBrowsable_Refresh() Implements IBrowsable.Refresh

        Dim strStr As String
        Dim idx As Integer
        Dim strScratchString As String
        Dim lngParams As Integer

        strScratchString = mstrPersistString

        'Split Up Fake Call String To Work Out Params
        strStr = Trim(mstrPersistString)

        ' For "Lib.Cls.Run(5,a:,b);" the next steps give "Lib", then "Cls", then "Run", and leave
        ' "5,a:,b);" as the argument text.
        strPlugDLL = Left(strStr, InStr(strStr, ".") - 1)
        strStr = Mid(strStr, InStr(strStr, ".") + 1)
        strPlugClass = Left(strStr, InStr(strStr, ".") - 1)
        strStr = Mid(strStr, InStr(strStr, ".") + 1)
        ' Without a parenthesis the whole remainder is the function name and there are no argument
        ' characters.
        If InStr(strStr, "(") <> 0 Then
            strPlugFuncName = Left(strStr, InStr(strStr, "(") - 1)
            strStr = Mid(strStr, InStr(strStr, "(") + 1)
        Else
            strPlugFuncName = strStr
            strStr = ""
        End If
        ' The semicolon is stripped before the parenthesis, so an ending of ");" is handled in
        ' full.
        If Right(strStr, 1) = ";" Then strStr = Left(strStr, Len(strStr) - 1)
        If Right(strStr, 1) = ")" Then strStr = Left(strStr, Len(strStr) - 1)

        ' ":," is the escaped comma written by IEditable_Update; it is hidden before the split and
        ' turned back into a plain comma afterwards, so "5,a:,b" yields the arguments "5" and
        ' "a,b".
        strStr = Replace(strStr, ":,", "COMMA_REPLACED")

        'Load Array Of Call params
        arrPlugFuncParams = Split(strStr, ",")

        ' Split on an empty string returns one empty element, so a call with no arguments still
        ' gives the first parameter an empty value.
        For idx = LBound(arrPlugFuncParams) To UBound(arrPlugFuncParams)
            arrPlugFuncParams(idx) = Replace(arrPlugFuncParams(idx), "COMMA_REPLACED", ",")
        Next idx


        'Get A Call Syntax String From The DLL

        'Initialise The OLE Object
        Dim oPlug As Object = TryGetPlugInObject(strPlugDLL & "." & strPlugClass, True)
        ' When the add-in does not support the wizard, the field arrays keep whatever an earlier
        ' Refresh left in them, or hold only "id" and "Name" on the first Refresh.
        If oPlug.SupportsWizard Then

            ' The add-in's description of the function: a parameter count and a 1-based Parameter
            ' list with name, description, data type, long description, example and default.
            Dim oPWFactDefn As Object


            oPWFactDefn = oPlug.UserProc(strPlugFuncName) 'Get The List Of Param Data


            ' Each array gets ParameterCount + 2 slots; for 3 parameters that is indexes 0 to 4.
            ReDim vntValues(oPWFactDefn.ParameterCount + ADDITIONAL_FIELDS - 1) 'Up by 2 for ID and Call name
            ReDim vntFields(oPWFactDefn.ParameterCount + ADDITIONAL_FIELDS - 1)
            ReDim vntFieldTypes(oPWFactDefn.ParameterCount + ADDITIONAL_FIELDS - 1)
            ReDim vntFieldDefault(oPWFactDefn.ParameterCount + ADDITIONAL_FIELDS - 1)
            ReDim vntFieldExample(oPWFactDefn.ParameterCount + ADDITIONAL_FIELDS - 1)
            ReDim vntFieldLongDesc(oPWFactDefn.ParameterCount + ADDITIONAL_FIELDS - 1)

            vntFields(0) = "id"
            ' The single row's ID is fixed at 1, which is the only value IBrowsable_Seek can find.
            vntValues(0) = 1
            vntFieldTypes(0) = eParamEditTypes.ePPText

            vntFields(1) = "Name"
            vntValues(1) = strPlugFuncName & " - (MODULE: " & strPlugDLL & "." & strPlugClass & ")"
            vntFieldTypes(1) = eParamEditTypes.ePPText

            ' lngParams walks the parsed arguments alongside the parameters, pairing them by
            ' position.
            lngParams = LBound(arrPlugFuncParams)
            For idx = 0 To oPWFactDefn.ParameterCount - 1
                ' The add-in numbers parameters from 1, so parameter idx + 1 fills slot idx + 2.
                ' The slot's field name ends up as the parameter's Description, assigned second,
                ' and that text serves as both the recordset column name and the edit-field key.
                vntFields(idx + 2) = oPWFactDefn.Parameter(idx + 1).Name
                vntFields(idx + 2) = oPWFactDefn.Parameter(idx + 1).Description
                vntFieldTypes(idx + 2) = oPWFactDefn.Parameter(idx + 1).DataType
                vntFieldLongDesc(idx + 2) = oPWFactDefn.Parameter(idx + 1).LongDescription

                ' GetDefaultValueForObject tries two property names and falls back to an empty
                ' string.
                vntFieldDefault(idx + 2) = GetDefaultValueForObject(oPlug.UserProc(strPlugFuncName).Parameter(idx + 1))
                vntFieldExample(idx + 2) = oPWFactDefn.Parameter(idx + 1).Example

                'Extended To Pull Out Usual SQL Call Params If Present
                If lngParams <= UBound(arrPlugFuncParams) Then
                    ' When the call has fewer arguments than the add-in has parameters, the rest
                    ' keep the Nothing left by ReDim; arguments beyond the parameter count are
                    ' ignored.
                    vntValues(idx + 2) = arrPlugFuncParams(lngParams)
                End If
                lngParams = lngParams + 1


            Next idx

            oPWFactDefn = Nothing

        ElseIf vntFields Is Nothing Then
            ' Reached only when the add-in lacks wizard support and no earlier Refresh filled the
            ' arrays, so the row then has only id and Name.
            ReDim vntValues(ADDITIONAL_FIELDS - 1)
            ReDim vntFields(ADDITIONAL_FIELDS - 1)
            ReDim vntFieldTypes(ADDITIONAL_FIELDS - 1)
            ReDim vntFieldDefault(ADDITIONAL_FIELDS - 1)
            ReDim vntFieldExample(ADDITIONAL_FIELDS - 1)
            ReDim vntFieldLongDesc(ADDITIONAL_FIELDS - 1)

            vntFields(0) = "id"
            vntValues(0) = 1
            vntFieldTypes(0) = eParamEditTypes.ePPText

            vntFields(1) = "Name"
            vntValues(1) = strPlugFuncName & " - (MODULE: " & strPlugDLL & "." & strPlugClass & ")"
            vntFieldTypes(1) = eParamEditTypes.ePPText
        End If

        oPlug = Nothing


        ' Explorer level is one deeper than the parent's, or 0 with no parent.
        If (Not moParent Is Nothing) Then
            IBrowsable_Level = moParent.Level + 1
        Else
            IBrowsable_Level = 0
        End If


        ' Refresh runs again after each Update, so any earlier recordset is closed before it is
        ' replaced.
        If ((Not rstData Is Nothing)) Then
            'Close the existing recordset if open
            If rstData.State = ADOR.ObjectStateEnum.adStateOpen Then
                Call rstData.Close()
            End If
        End If


        rstData = New ADODB.Recordset

        With rstData
            ' Create field definitions.
            For idx = LBound(vntFields) To UBound(vntFields)
                ' Every column is text of up to 255 characters, whatever the parameter's data
                ' type.
                rstData.Fields.Append(vntFields(idx), ADOR.DataTypeEnum.adVarChar, 255, ADOR.FieldAttributeEnum.adFldUnspecified)
            Next idx

            ' Open the recordset.

            rstData.Open()
            ' AddNew with the name and value arrays creates the single row, UpdateBatch commits it
            ' to the local recordset, and MoveFirst positions the cursor on it.
            rstData.AddNew(vntFields, vntValues)

            rstData.UpdateBatch(ADOR.AffectEnum.adAffectAll)

            rstData.MoveFirst()
        End With
    End Sub
    ''' <summary>
    ''' Searches the whole recordset for the given ID and reports whether a row matched.
    ''' </summary>
    Private Function IBrowsable_Seek(ByVal ID As Integer) As Boolean Implements IBrowsable.SSeek

        ' The filter is cleared so Find sees every row, and the cursor goes to the first row
        ' because Find searches forward from the current one.
        rstData.Filter = ADODB.FilterGroupEnum.adFilterNone

        rstData.MoveFirst()
        rstData.Find(" ID = " & ID)

        ' Find leaves the cursor at EOF when nothing matches.
        IBrowsable_Seek = Not rstData.EOF()

    End Function

    ''' <summary>
    ''' Matches the lower-cased name against the keys from MethodCallList; unknown names do nothing.
    ''' </summary>
    Private Sub ICustomMethods_ExecMethod(ByVal Name As Object) Implements ICustomMethods.ExecMethod

        Select Case LCase(Name)
            Case "defaults"
                ApplyDefaults()

            Case "example"
                ApplyExample()
        End Select


    End Sub

    ''' <summary>
    ''' Rebuilds the call text from the DLL, class and function names set by the last Refresh and
    ''' from the parameter items of Fields, then stores it and refreshes.
    ''' </summary>
    Private Sub IEditable_Update(ByVal Fields As Collection) Implements IEditable.Update

        Dim idx As Integer
        Dim strScratchString As String
        Dim lngLast As Integer

        mstrCallSyntax = strPlugDLL & "." & strPlugClass & "." & strPlugFuncName & "({***PARAMS_HERE***})"

        lngLast = Fields.Count
        ' Walks back over trailing empty values but stops at item 4, the first parameter; with
        ' items 4 to 6 holding "a", "", "" it stops at 4. With only three items no parameter is
        ' read.
        While lngLast > 4 AndAlso CStr(Fields.Item(lngLast).Value & "") = ""
            lngLast = lngLast - 1
        End While


        ' Commas inside a value are escaped as ":," so Refresh can tell them from argument
        ' separators; "x,y" is written as "x:,y".
        For idx = 4 To lngLast


            strScratchString = strScratchString & Replace(Fields.Item(idx).Value, ",", ":,")
            If idx <> lngLast Then strScratchString = strScratchString & ","

        Next idx

        ' Trailing empty arguments are dropped, but empty ones in the middle stay. Example: values
        ' "a", "", "" give "a"; values "", "b" give ",b".
        While Right(strScratchString, 1) = "," And Right(strScratchString, 2) <> ":,"
            strScratchString = Left(strScratchString, Len(strScratchString) - 1)
        End While

        ' With function Lib.Cls.Run and values 5 and "a,b", the result is "Lib.Cls.Run(5,a:,b)".
        mstrCallSyntax = Replace(mstrCallSyntax, "{***PARAMS_HERE***}", strScratchString)

        ' Refresh re-parses the new text and rebuilds the arrays and the recordset, so the stored
        ' values come back through the add-in's parameter list.
        mstrPersistString = mstrCallSyntax
        IBrowsable_Refresh()

    End Sub


    ''' <summary>
    ''' Creates the add-in's "MyModules" object and returns either its List or its ListDescs,
    ''' turning the common failures into descriptive errors.
    ''' </summary>
    Public Function PlugInsModuleList(ByVal DLLName As String, Optional ByVal ReturnDescsList As Boolean = False) As Object

        Dim objScratch As Object

        On Error Resume Next
        objScratch = CreateObject(DLLName & ".MyModules", "")

        Select Case Err.Number
            Case 0
                On Error GoTo 0
            ' Error 429 means the object could not be created, so the add-in is missing or
            ' unregistered.
            Case 429
                On Error GoTo 0
                Err.Raise(vbObjectError, Description:="The specified Add-In [" & DLLName & "] does not exist or support the required Evdavia Add-Ins interface.")
            Case Else
                ' Any other error is passed to PushError and then re-raised and cleared through
                ' PopError.
                Call PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
                On Error GoTo 0
                Call PopError(CError.RaiseActions.eRaiseAndClear)
        End Select

        On Error Resume Next
        If ReturnDescsList Then PlugInsModuleList = objScratch.ListDescs Else PlugInsModuleList = objScratch.List
        Select Case Err.Number
            Case 0
                On Error GoTo 0
            ' Error 438 means the object lacks the requested member.
            Case 438
                On Error GoTo 0
                Err.Raise(vbObjectError, Description:="The specified Add-In [" & DLLName & "] does not support the required Evdavia Add-Ins interface.")
            Case Else
                Call PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
                On Error GoTo 0
                Call PopError(CError.RaiseActions.eRaiseAndClear)
        End Select

    End Function


    ''' <summary>
    ''' Shows the wizard over the installed add-in lists and returns the chosen call text, or an
    ''' empty string when the wizard was cancelled.
    ''' </summary>
    Public Function UserSelectPlugInModule(ByRef ParentForm As Object) As String

        Using oWiz As New frmWizard


            oWiz.Parent_Renamed = Me
            Call oWiz.Build(marrAddInsDLLList, marrAddInsNames)

            oWiz.ShowDialog()

            If oWiz.Cancelled Then
                UserSelectPlugInModule = ""
            Else
                UserSelectPlugInModule = oWiz.CallSyntax
            End If
            oWiz.Close()

        End Using

    End Function

    ''' <summary>
    ''' Creates the add-in object from the given class identifier and returns an array of its
    ''' function names, or text blocks describing them when ReturnDescsList is set.
    ''' </summary>
    Public Function PlugInModuleFunctionsList(ByVal PlugInCLSID As Object, Optional ByVal ReturnDescsList As Boolean = False) As Object

        Dim objScratch As Object
        Dim lngCnt As Integer
        Dim i As Integer
        Dim arrReturn As Object

        'New PlugPower Class Facility...

        On Error Resume Next
        objScratch = CreateObject(PlugInCLSID, "")

        Select Case Err.Number
            Case 0
                On Error GoTo 0
            Case 429
                On Error GoTo 0
                Err.Raise(vbObjectError, Description:="The specified Add-In [" & PlugInCLSID & "] does not exist or is not correctly registered.")
            Case Else
                Call PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
                On Error GoTo 0
                Call PopError(CError.RaiseActions.eRaiseAndClear)
        End Select

        On Error Resume Next
        ' A missing UserProcCount member gives error 438 and is reported as an unsupported
        ' interface.
        lngCnt = objScratch.UserProcCount

        Select Case Err.Number
            Case 0
                On Error GoTo 0
            Case 438
                On Error GoTo 0
                Err.Raise(vbObjectError, Description:="The specified Add-In [" & PlugInCLSID & "] does not support the required Evdavia Add-Ins interface.")
            Case Else
                Call PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
                On Error GoTo 0
                Call PopError(CError.RaiseActions.eRaiseAndClear)
        End Select

        ' A count of 0 gives an empty array.
        ReDim arrReturn(lngCnt - 1)

        ' UserProc is numbered from 1 while the returned array starts at 0.
        For i = 0 To lngCnt - 1
            If ReturnDescsList Then
                ' Each block starts with the name; description, use-when and instruction sections
                ' are added only when they are not empty, each followed by a blank line.
                arrReturn(i) = "Name: " & MapNull(objScratch.UserProc(i + 1).Name, "") & vbCrLf & vbCrLf
                If MapNull(objScratch.UserProc(i + 1).Description, "") > "" Then
                    arrReturn(i) = arrReturn(i) & "Description : " & MapNull(objScratch.UserProc(i + 1).Description, "") & vbCrLf & vbCrLf
                End If
                If MapNull(objScratch.UserProc(i + 1).UseWhen, "") > "" Then
                    arrReturn(i) = arrReturn(i) & "Use When : " & MapNull(objScratch.UserProc(i + 1).UseWhen, "") & vbCrLf & vbCrLf
                End If
                If MapNull(objScratch.UserProc(i + 1).Instructions, "") > "" Then
                    arrReturn(i) = arrReturn(i) & "Instructions : " & MapNull(objScratch.UserProc(i + 1).Instructions, "") & vbCrLf & vbCrLf
                End If
            Else
                arrReturn(i) = objScratch.UserProc(i + 1).Name
            End If
        Next i

        PlugInModuleFunctionsList = arrReturn

    End Function

    ''' <summary>
    ''' Copies each parameter's default into the last-built edit fields, then rebuilds the call and
    ''' flags the UI as changed.
    ''' </summary>
    Private Sub ApplyDefaults()

        Dim idx As Integer

        For idx = LBound(vntFields) To UBound(vntFields)
            ' The id and Name slots are skipped, matched without regard to case.
            If Not IsIn(New Object() {"ID", "NAME"}, UCase(vntFields(idx))) Then
                ' Moved into catch error lines because we may have a combination of different describe macro types. Not all of which will
                ' have all of the fields.
                On Error Resume Next
                colEditFields.Item(vntFields(idx)).Value = vntFieldDefault(idx)
                On Error GoTo 0
            End If
        Next


        ' Update rewrites the call text and refreshes, so the defaults become the stored
        ' arguments.
        Call IEditable_Update(colEditFields)


        ' The UI object is told its data changed so it can reflect the new values.
        If moUI Is Nothing = False Then     ' immigrated from moUI <> 0 due to condition never True
            moUI.MyDataChanged = True
        End If

    End Sub


    ''' <summary>
    ''' Works like ApplyDefaults but copies each parameter's example value.
    ''' </summary>
    Private Sub ApplyExample()

        Dim idx As Integer

        For idx = LBound(vntFields) To UBound(vntFields)
            If Not IsIn(New Object() {"ID", "NAME"}, UCase(vntFields(idx))) Then
                On Error Resume Next
                colEditFields.Item(vntFields(idx)).Value = vntFieldExample(idx)
                On Error GoTo 0
            End If
        Next

        Call IEditable_Update(colEditFields)

        If moUI Is Nothing = False Then     ' immigrated from moUI <> 0 due to condition never True
            moUI.MyDataChanged = True
        End If

    End Sub
    ''' <summary>
    ''' Returns the parameter's Default property if it can be read, else DefaultValue, else an empty
    ''' string.
    ''' </summary>
    Private Function GetDefaultValueForObject(ByRef oAddInUserProcParameter As Object) As Object
        If IsPropertyGetSupported(oAddInUserProcParameter, "Default") Then
            GetDefaultValueForObject = oAddInUserProcParameter.Default
        ElseIf IsPropertyGetSupported(oAddInUserProcParameter, "DefaultValue") Then
            GetDefaultValueForObject = oAddInUserProcParameter.DefaultValue
        Else
            GetDefaultValueForObject = ""
        End If
    End Function

    ''' <summary>
    ''' Probes by reading the property with CallByName, so the getter runs once. Error 438 means the
    ''' member is missing and gives False; any other error is raised again as a generic error.
    ''' </summary>
    Public Function IsPropertyGetSupported(ByRef TheObject As Object, ByVal PropertyName As String) As Boolean
        On Error GoTo TypeError
        CallByName(TheObject, PropertyName, vbGet)
        IsPropertyGetSupported = True
        Exit Function
TypeError:
        If Err.Number = 438 Then
            IsPropertyGetSupported = False
            Err.Clear()
        Else
            Err.Raise(vbObjectError, "IsPropertyGetSupported", "Unexpected Error trying to check for the existence of object property.")
        End If
    End Function
End Class
