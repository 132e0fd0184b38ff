Option Strict Off
Option Explicit On

Imports ADODB
Imports PLLIB
Imports Microsoft.VisualBasic.Compatibility
Imports PLPLUGC.modCommonExtensions
Imports PLPLUGC.modCommonExtensionsII
Imports PLPLUGC.modCommonExtensionsIII
Imports PLPLUGC.modPLPLUGC
''' <summary>
''' Shared helpers that describe edit fields, map drop-down text to record IDs and back, check
''' required fields, delete childless records and compare version strings.
''' </summary>
Module modIBrowsableExtensions

    Public Const CURR_DLL_SUPPORT_MIN As String = "6.0.5"
    Public Const PASSWORD_MAX_LEN As Integer = 100
    Public Const eSQLETLEdit As Short = 60
    Public Const eSQLEditRTF As Short = 61
    Public Const eSelectConnCacheMultiple As Short = 62
    Public Const eSelectODBCDriver As Short = 63
    Public Const eSelectMYOBODBCDriver As Short = 64
    Public Const eSelectTextItemFromFile As Short = 65

    Function FieldFactory(ByRef Name As String, ByRef [Alias] As String, ByRef TType As Integer, ByRef Length As Integer, Optional ByRef EditMethod As enumEditMethod = enumEditMethod.eText, Optional ByRef AdvancedOption As Boolean = False, Optional ByRef ComboIDArray As Object = Nothing, Optional ByRef ComboDescArray As Object = Nothing, Optional ByRef ObjectTypeID As String = "") As Cfield
        ' *************************************************************************************************
        ' Routine:      FieldFactory
        ' Description:  Creates a Variant of type Cfield, populates it and returns it
        ' *************************************************************************************************
        Dim Ret As New Cfield
        If EditMethod = enumEditMethod.eEditMethodComboWithRef Or EditMethod = enumEditMethod.eEditMethodComboLBWithRef Then
            ' Both reference arrays must be real arrays, or the call raises a program logic error
            ' naming the field's alias.
            If Not (IsArray(ComboIDArray) And IsArray(ComboDescArray)) Then Err.Raise(vbObjectError, "", "Program Logic Error: Reference values must be supplied to a Combo Edit Field: [" & [Alias] & "]")
            ' The arrays are parallel, so an ID and its description share an index. Bounds must
            ' match at both ends, e.g. IDs 0..2 with descriptions 0..2.
            If Not UBound(ComboIDArray) = UBound(ComboDescArray) Or Not LBound(ComboIDArray) = LBound(ComboDescArray) Then Err.Raise(vbObjectError, "", "Program Logic Error: Reference ID count does not match Description Count for Combo Values: [" & [Alias] & "]")
        End If
        With Ret
            .Name = Name
            .Alias = [Alias]
            .TType = TType
            .Length = Length
            .EditMethod = EditMethod
            .Advanced = AdvancedOption
            .ComboIDArray = ComboIDArray
            .ComboDescArray = ComboDescArray
        End With
        FieldFactory = Ret
    End Function

    Sub SeekByItemData(ByRef data As IBrowsable, ByRef Control As Object)
        ' *************************************************************************************************
        ' Routine:      SeekByItemData
        ' Arguments:    Data:ByRef IBrowsable - IBrowsable To Work With
        '               Control > The Control That Contains the ItemData Property
        ' Description:  Takes The ItemData Property from The File ListBox Which Coresponds
        '               to the Datafile OBJECTID Field And Applies it to the IBrowsable Seek
        ' *************************************************************************************************
        With data
            ' The ItemData of the selected row is handed to SSeek as the key to seek.
            .SSeek(Control.ItemData(Control.ListIndex))
        End With
    End Sub

    ' ***********************************************************************************************
    ' Routine       TryGetIcon
    ' Description:  Attempts to Load an Icon from the Internal Resources for the DLL
    Function TryGetIcon(ByVal Key As String) As System.Drawing.Icon
        ' Resource names are "ico" plus the upper-cased key, so "save" looks up "icoSAVE". A
        ' missing resource returns Nothing, and a resource that is not an Icon fails the cast.
        Return CType(My.Resources.ResourceManager.GetObject("ico" & Key.ToUpperInvariant), System.Drawing.Icon)
    End Function

    Function TryGetImage(ByVal Key As String) As System.Drawing.Image
        ' The key is upper-cased with no prefix, so these resource names must be stored in upper
        ' case.
        Return CType(My.Resources.ResourceManager.GetObject(Key.ToUpperInvariant), System.Drawing.Image)
    End Function

    Function TryGetImageCaseSensitive(ByVal Key As String) As System.Drawing.Image
        ' The key is used exactly as given, for resources whose names are not all upper case.
        Return CType(My.Resources.ResourceManager.GetObject(Key), System.Drawing.Image)
    End Function


    Sub DeleteIBrowsableIfNoChildren(ByRef O As IBrowsable)
        ' ************************************************************************************
        ' Routine:      DeleteIBrowsableIfNoChildren
        ' Description:  If O doesn't have children then Delete it in both GLOB.cDATA and the database
        '               via adodc
        ' ************************************************************************************

        O.Children.Refresh()
        ' NoData is read after the refresh so the check reflects the children as they are now.
        If O.Children.NoData Then
            ' On SQL CE connections the row is removed with a DELETE statement through
            ' ExecTransaction. Otherwise the recordset's current row is deleted.
            If Not GDATA.IsConnectionForSQLCE Then
                O.RawData.Delete()
            Else
                Dim SQL As String

                ' For an ID of 42 this appends " WHERE id = 42" to the table's delete statement.
                SQL = GDATA.GetDeleteSQL(O.RawData.DataMember) & " WHERE id = " & CStr(O.ID)
                GDATA.ExecTransaction(SQL)
            End If

            ' The requery runs on both paths so the recordset no longer shows the deleted row.
            O.RawData.Requery()
        Else
            ' if we create a User Def Error here why would anyone remember 500 error codes that could change with each enhancement?
            GLOB.AXLentAdmin.Errors.Item("DEL_CHILDREN_FIRST").RaiseMe(O.TypeName, O.Children.TypeName)

        End If
    End Sub


    ''' <summary>
    ''' True only for an IEditable object whose "name" edit field uses plain text editing. Any other
    ''' object returns False.
    ''' </summary>
    Public Function IsObjectRenameable(ByRef oEdit As IBrowsable)
        ' ********************************************************************************************************************
        ' Routine:      IsObjectRenameable
        ' Description:  Tests if the supplied object supports the IEditable interface and then checks
        '               for the existence of the "name" field in its EditFields,
        '               in which case the field object is checked for Edit Method 1
        '______________________________________________________________________
        ' Dependencies: oEdit.EditFields
        ' ********************************************************************************************************************
        Dim Ret As Boolean = False

        If TypeOf oEdit Is IEditable Then
            With CType(oEdit, IEditable)
                If IsInEditsCollection(.EditFields, "name") Then
                    If .EditFields("name").EditMethod = enumEditMethod.eEditMethodText Then
                        Ret = True
                    Else
                        Ret = False
                    End If
                Else
                    Ret = False
                End If
            End With
        End If

        Return Ret
    End Function


    ''' <summary>
    ''' Keys in a Visual Basic Collection are matched without regard to case, so "Name" also finds
    ''' "name".
    ''' </summary>
    Function IsInEditsCollection(ByRef Cln As Collection, ByVal Name As String) As Boolean
        ' *************************************************************************************************
        ' Routine:      IsInEditsCollection
        ' Arguments:    cln - ByRef Collection - collection to search
        '               Name - key to find
        ' Return:       True if the key is in the collection
        ' *************************************************************************************************

        Return Cln.Contains(Name)

    End Function

    ''' <summary>
    ''' The position found in DescArray indexes IDArray, so the two arrays must be parallel. Any
    ''' position outside IDArray's bounds counts as not found. When not found and no error is
    ''' raised, the result is 0.
    ''' </summary>
    Function GetIDOfDropDownText(ByVal Value As String, ByVal DescArray As Object, ByVal IDArray As Object, Optional ByVal RaiesErrorOnFail As Boolean = True) As Integer
        '***********************************************************************************
        'Routine:       GetIDOfDropDownText
        'Description:   Given a description, return the appropriate database ID

        Dim i As Integer
        i = FindFirst(DescArray, Value)
        If i >= LBound(IDArray) And i <= UBound(IDArray) Then
            GetIDOfDropDownText = CInt(IDArray(i))
        Else
            If RaiesErrorOnFail Then Err.Raise(vbObjectError, "", "Entry [" & Value & "] not found.")
        End If
    End Function

    ''' <summary>
    ''' The bounds check uses IDArray only, so DescArray must have the same bounds. When not found
    ''' and no error is raised, the result is Nothing.
    ''' </summary>
    Function GetDescOfID(ByVal Value As Object, ByVal DescArray As Object, ByVal IDArray As Object, Optional ByVal RaiesErrorOnFail As Boolean = True)
        '***********************************************************************************
        'Routine:       GetDescOfID
        'Description:   Given a database ID, return the appropriate description

        Dim i As Integer

        i = FindFirst(IDArray, Value)
        If i >= LBound(IDArray) And i <= UBound(IDArray) Then
            GetDescOfID = DescArray(i)
        Else
            If RaiesErrorOnFail Then Err.Raise(vbObjectError, "", "Entry [" & Value & "] not found.")
        End If
    End Function

    'Returns the index of the first control whose Tag matches TagValue, or -1
    Public Function FindControlIDByTag(ByRef Control As Object, ByVal TagValue As Object) As Integer
        ' Control must be a control array exposing LBound and UBound. The scan stops at the first
        ' match and returns -1 when none matches.
        Dim i As Integer
        FindControlIDByTag = -1
        For i = Control.LBound To Control.UBound
            If Control(i).Tag = TagValue Then
                FindControlIDByTag = i
                Exit For
            End If
        Next i
    End Function


    Sub AssertDisallowBlankFields(ByVal Fields As Collection, ByVal FieldNames As Object)
        ' *************************************************************************************************
        ' Routine:      AssertDisallowBlankFields
        ' Description:  18Dec1997
        ' Arguments:    Fields as the edit field collection
        '               FieldNames - An array of names to test
        ' Raises:       FIELD_CANNOT_BE_BLANK
        ' *************************************************************************************************
        Dim i As Integer
        ' Names missing from the collection are skipped without error. Checking stops at the first
        ' blank field, which is reported by its alias.
        For i = LBound(FieldNames) To UBound(FieldNames)
            If IsInEditsCollection(Fields, FieldNames(i)) Then
                ' Trim makes a value of only spaces count as blank.
                If Trim(Fields(FieldNames(i)).Value) = "" Then
                    GLOB.AXLentAdmin.Errors.Item("FIELD_CANNOT_BE_BLANK").RaiseMe(Fields(FieldNames(i)).Alias)
                End If
            End If
        Next i
    End Sub

    Function GetEditPropertyValueOrDefault(ByRef EditFields As Collection, ByVal Name As String, ByVal DefaultValue As Object) As Object
        ' A missing field returns DefaultValue. A present field's value goes through MapNull with
        ' the same default.
        If IsInEditsCollection(EditFields, Name) Then
            GetEditPropertyValueOrDefault = MapNull(EditFields(Name).Value, DefaultValue)
        Else
            GetEditPropertyValueOrDefault = DefaultValue
        End If
    End Function

    ''' <summary>
    ''' Every recordset field not in Omit becomes a plain-text edit keyed by its name. With
    ''' OnlyAddIfNotExists False, a name already in the collection makes Collection.Add raise a
    ''' duplicate-key error.
    ''' </summary>
    Function FieldFactoyAll(ByRef clnEdits As Collection, ByRef oBrowse As IBrowsable, ByVal OnlyAddIfNotExists As Boolean, Optional ByVal Omit As Object = Nothing)
        ' *************************************************************************************************
        ' Routine:      FieldFactoyAll
        ' Arguments:    clnEdits as the edit field collection
        '               oBrowse - the Browsable object to add all fields for
        '               OnlyAddIfNotExists - skip fields that are already in the collection
        '               Omit - Field names to omit
        ' Description:  Adds All Fields to the Edits Collection that aren't omitted
        '               (and, if OnlyAddIfNotExists, aren't already in it)
        ' *************************************************************************************************
        Dim ofld As Field
        Dim bSkipIt As Boolean

        For Each ofld In oBrowse.RawData.Fields
            With ofld
                If Not modCommonExtensions.IsIn(Omit, .Name) Then
                    If OnlyAddIfNotExists Then
                        bSkipIt = IsInEditsCollection(clnEdits, .Name)
                    Else
                        bSkipIt = False
                    End If

                    If Not bSkipIt Then
                        ' The field name serves as name, alias and collection key. The type and
                        ' size come from the ADO field.
                        clnEdits.Add(FieldFactory(.Name, .Name, .Type, .DefinedSize, enumEditMethod.eEditMethodText), .Name)
                    End If
                End If
            End With
        Next ofld

    End Function

    ''' <summary>
    ''' When creation fails and RaiseErrorIfCant is False, the result is Nothing and no error
    ''' surfaces.
    ''' </summary>
    Function TryGetObject(ByVal CLASSID As String, ByVal RaiseErrorIfCant As Boolean, Optional ByVal GLOB_ERROR_TO_THROW_CODE As String = "CANT_GET_OBJECT")
        ' *************************************************************************************************
        ' Routine:      TryGetObject
        ' Arguments:    CLASS - The Class ID String
        '               RaiseErrorIfCant - A Boolean value to determine if this routine is to raise an error  - True when it can't create the object.
        ' Def Err / Event if it Raises: GLOB_ERROR_TO_THROW_CODE
        ' Date:         19980320
        ' *************************************************************************************************
        On Error Resume Next
        TryGetObject = CreateObject(CLASSID)

        If Err.Number Then
            Dim xd As String
            ' The description is saved first because any On Error statement clears the Err object.
            xd = Err.Description
            On Error GoTo 0

            If RaiseErrorIfCant Then
                ' An empty error code falls back to CANT_GET_OBJECT.
                If GLOB_ERROR_TO_THROW_CODE > "" Then
                    GLOB.AXLentAdmin.Errors.Item(GLOB_ERROR_TO_THROW_CODE).RaiseMe(CLASSID, xd)
                Else
                    GLOB.AXLentAdmin.Errors("CANT_GET_OBJECT").RaiseMe(CLASSID, xd)
                End If
            End If
        End If
    End Function
    
    ''' <summary>
    ''' Reads the named property late-bound. With IgnoreErrors, a failure returns "ERR: " plus the
    ''' error text instead of raising.
    ''' </summary>
    Function GetBrowsableDerivedFieldValue(ByRef objBrowse As Object, ByVal DerivedFieldName As String, ByVal IgnoreErrors As Boolean)
        ' ********************************************************************************************
        ' Arguments:     oBrowse - A browsable object
        '                Field - Name of the field to return for the object
        '                IgnoreErrors - determines if errors should be ignored and the Description returned as the control value
        '
        ' Description:   Given a browsable object and a field name, tries to get the field value and return it
        '
        ' ********************************************************************************************
        If IgnoreErrors Then
            On Error Resume Next
            GetBrowsableDerivedFieldValue = CallByName(objBrowse, DerivedFieldName, vbGet)
            If Err.Number Then
                GetBrowsableDerivedFieldValue = "ERR: " & Err.Description
            End If
        Else
            GetBrowsableDerivedFieldValue = CallByName(objBrowse, DerivedFieldName, vbGet)
        End If
    End Function


    ' *************************************************************************************************
    ' Routine:      VersionGreaterThanOrEqualTo
    ' *************************************************************************************************
    Private Function VersionGreaterThanOrEqualTo(ByVal LHS As String, ByVal RHS As String) As Boolean

        'Notes:     For efficiency, we assume that the versions passed in are formatted
        'properly and are correct.  In all probability, they came from a program variable.
        Dim LArray As Object
        Dim rArray As Object
        Dim i As Integer

        ' An empty version is the lowest: both empty counts as equal, an empty LHS is less, and an
        ' empty RHS is less.
        If LHS = "" And RHS = "" Then Return True
        If LHS = "" Then Return False
        If RHS = "" Then Return True

        ' Each version needs at least three dot-separated integer parts. Parts after the third are
        ' ignored, and a non-numeric part makes CInt raise.
        LArray = Split(LHS, ".")
        rArray = Split(RHS, ".")

        For i = LBound(LArray) To UBound(LArray)
            LArray(i) = CInt(LArray(i))
        Next

        For i = LBound(rArray) To UBound(rArray)
            rArray(i) = CInt(rArray(i))
        Next

        ' Parts are compared as numbers, not text, so "6.0.10" is greater than "6.0.5".
        If CInt(LArray(0)) > CInt(rArray(0)) Then
            Return True
        ElseIf CInt(LArray(0)) < CInt(rArray(0)) Then
            Return False
        End If

        If CInt(LArray(1)) > CInt(rArray(1)) Then
            Return True
        ElseIf CInt(LArray(1)) < CInt(rArray(1)) Then
            Return False
        End If

        If CInt(LArray(2)) > CInt(rArray(2)) Then
            Return True
        ElseIf CInt(LArray(2)) < CInt(rArray(2)) Then
            Return False
        End If

        ' Reached only when all three parts are equal.
        Return True
    End Function

    Function VersionLessThan(ByVal LHS As String, ByVal RHS As String) As Boolean
        ' "6.0.4" is less than "6.0.5". An empty LHS is less than any non-empty RHS.
        Return Not VersionGreaterThanOrEqualTo(LHS, RHS)
    End Function

    ''' <summary>
    ''' TypeName gives the runtime class. Every "CXLENT" is removed regardless of case before
    ''' upper-casing, so "CIxsanixClient" gives "CLIENT".
    ''' </summary>
    Function GetObjectTypeCode(ByRef oBrowse As IBrowsable) As String
        ' *************************************************************************************************
        ' Routine:      GetObjectTypeCode
        ' Arguments:    oBrowse - the Browsable object to return the code for
        ' Description:  Removes the CXLENT from the beginning of the Class Name and Uppercases the result
        ' *************************************************************************************************
        GetObjectTypeCode = UCase(Replace(TypeName(oBrowse), "CXLENT", "", , , CompareMethod.Text))
    End Function
    '-----------------------------------------------------------------------------------------------------

End Module
