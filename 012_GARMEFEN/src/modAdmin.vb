''' <summary>
''' Holds module-wide state shared across the program: the configuration, the control object, the
''' system-variable object and the COM class IDs. It also provides helpers for OLE DB column types.
''' GetDataTypeAttribute gives a type's description or the delimiter that wraps a literal of that
''' type, and OverRideWrapperForAggs can then drop that delimiter for some aggregators.
''' IsCorrectType first resolves system variables in a value, then tests or performs its conversion
''' to a type. TryGetObject and IsComponentRegistered create COM objects late-bound.
''' UseInvertedCommas reads a setting from GAPP and creates GAPP on first use.
''' </summary>
Module modAdmin
    Public GConfig As CConfiguration
    ''' <summary>
    ''' Stays Nothing until something assigns it; UseInvertedCommas creates it on demand and reads
    ''' settings through its two-argument default member.
    ''' </summary>
    Public GAPP As CControl
    Public Const CMD_LINE_PARAM_DELIM_NEW = "[_]"
    Public GSysVars As Object
    ''' <summary>
    ''' These are ProgID strings of the form Library.Class, the kind that CreateObject, TryGetObject
    ''' and IsComponentRegistered accept.
    ''' </summary>
    Public Const CLSID_SYSVAR_TOOL = "PLPLUGD.CSystemVariable"
    Public Const CLSID_JOIN_TOOL = "GALVALIO.CJoinTool"

    ''' <summary>
    ''' Returns the description for TECHDESC or DESC (both give the same text) and the literal
    ''' delimiter for WRAPPER. Any other AttributeName returns Nothing. A type not listed gives a
    ''' Nothing description. Wrapper is left unassigned (Nothing) for numeric, binary and pointer
    ''' types, so those literals go unquoted. Example: (OleDbType.Date, "WRAPPER", "#") returns "#".
    ''' </summary>
    Public Function GetDataTypeAttribute(ByVal TType As OleDb.OleDbType, Optional ByVal AttributeName As String = "TECHDESC", Optional ByVal DateDelimiter As String = "") As Object
        Dim S As String
        Dim Wrapper As String
        Select Case TType
            Case OleDb.OleDbType.BigInt
                S = "An 8-byte signed integer (DBTYPE_I8)."
            Case OleDb.OleDbType.Binary
                S = "A binary value (DBTYPE_BYTES)."
            Case OleDb.OleDbType.Boolean
                S = "A Boolean value (DBTYPE_BOOL)."
            Case OleDb.OleDbType.BSTR
                S = "A null-terminated character string (Unicode) (DBTYPE_BSTR)."
                Wrapper = "'"
            Case OleDb.OleDbType.Char
                S = "A String value (DBTYPE_STR)."
                Wrapper = "'"
            Case OleDb.OleDbType.Currency
                S = "A currency value (DBTYPE_CY). Currency is a fixed-point number with four digits to the right of the decimal point. It is stored in an 8-byte signed integer scaled by 10,000."
            Case OleDb.OleDbType.Date
                S = "A Date value (DBTYPE_DATE). A date is stored as a Double, the whole part of which is the number of days since December 30, 1899, and the fractional part of which is the fraction of a day."
                Wrapper = DateDelimiter
            Case OleDb.OleDbType.DBDate
                S = "A date value (yyyymmdd) (DBTYPE_DBDATE)."
                Wrapper = DateDelimiter
            Case OleDb.OleDbType.DBTime
                S = "A time value (hhmmss) (DBTYPE_DBTIME)."
                Wrapper = DateDelimiter
            Case OleDb.OleDbType.DBTimeStamp
                S = "A date-time stamp (yyyymmddhhmmss plus a fraction in billionths) (DBTYPE_DBTIMESTAMP)."
                Wrapper = DateDelimiter
            Case OleDb.OleDbType.Decimal
                S = "An exact numeric value with a fixed precision and scale (DBTYPE_DECIMAL)."
            Case OleDb.OleDbType.Double
                S = "A double-precision floating point value (DBTYPE_R8)."
            Case OleDb.OleDbType.Empty
                S = "No value was specified (DBTYPE_EMPTY)."
            Case OleDb.OleDbType.Error
                S = "A 32-bit error code (DBTYPE_ERROR)."
            Case OleDb.OleDbType.Guid
                S = "A globally unique identifier (GUID) (DBTYPE_GUID)."
                Wrapper = "'"
            Case OleDb.OleDbType.IDispatch
                S = "A pointer to an IDispatch interface on an OLE object (DBTYPE_IDISPATCH)."
            Case OleDb.OleDbType.Integer
                S = "A 4-byte signed integer (DBTYPE_I4)."
            Case OleDb.OleDbType.IUnknown
                S = "A pointer to an IUnknown interface on an OLE object (DBTYPE_IUNKNOWN)."
            Case OleDb.OleDbType.LongVarBinary
                S = "A long binary value (Parameter object only)."
            Case OleDb.OleDbType.LongVarChar
                S = "A long String value (Parameter object only)."
                Wrapper = "'"
            Case OleDb.OleDbType.LongVarWChar
                S = "A long null-terminated string value (Parameter object only)."
                Wrapper = "'"
            Case OleDb.OleDbType.Numeric
                S = "An exact numeric value with a fixed precision and scale (DBTYPE_NUMERIC)."
            Case OleDb.OleDbType.Single
                S = "A single-precision floating point value (DBTYPE_R4)."
            Case OleDb.OleDbType.SmallInt
                S = "A 2-byte signed integer (DBTYPE_I2)."
            Case OleDb.OleDbType.TinyInt
                S = "A 1-byte signed integer (DBTYPE_I1)."
            Case OleDb.OleDbType.UnsignedBigInt
                S = "An 8-byte unsigned integer (DBTYPE_UI8)."
            Case OleDb.OleDbType.UnsignedInt
                S = "A 4-byte unsigned integer (DBTYPE_UI4)."
            Case OleDb.OleDbType.UnsignedSmallInt
                S = "A 2-byte unsigned integer (DBTYPE_UI2)."
            Case OleDb.OleDbType.UnsignedTinyInt
                S = "A 1-byte unsigned integer (DBTYPE_UI1)."
            ' This case is matched by its raw numeric value, and it gets the same single-quote
            ' wrapper as the string types.
            Case CType(132, OleDb.OleDbType)
                S = "A user-defined variable (DBTYPE_UDT)."
                Wrapper = "'"
            Case OleDb.OleDbType.VarBinary
                S = "A binary value (Parameter object only)."
            Case OleDb.OleDbType.VarChar
                S = "A String value (Parameter object only)."
                Wrapper = "'"
            Case OleDb.OleDbType.Variant
                S = "An Automation Variant (DBTYPE_VARIANT)."
            Case OleDb.OleDbType.VarWChar
                S = "A null-terminated Unicode character string (Parameter object only)."
                Wrapper = "'"
            Case OleDb.OleDbType.WChar
                S = "A null-terminated Unicode character string (DBTYPE_WSTR)."
                Wrapper = "'"
        End Select
        If AttributeName = "TECHDESC" Then
            GetDataTypeAttribute = S
        ElseIf AttributeName = "DESC" Then
            GetDataTypeAttribute = S 'MOT USED for now : Needs a look up table
        ElseIf AttributeName = "WRAPPER" Then
            GetDataTypeAttribute = Wrapper
        End If
    End Function

    ''' <summary>
    ''' Keeps the wrapper only when IsIn reports AggType among the values 0, 1 and 2; any other
    ''' aggregator returns "", so its result is written without delimiters. Example: a wrapper of
    ''' "'" with aggregator value 3 returns "".
    ''' </summary>
    Public Function OverRideWrapperForAggs(ByVal Wrapper As String, ByVal AggType As CRptEntity.eAggregators) As String
        If IsIn(New Integer() {1, 2, 0}, AggType) Then
            OverRideWrapperForAggs = Wrapper
        Else
            OverRideWrapperForAggs = ""
        End If
    End Function

    ''' <summary>
    ''' Returns True or False depending on whether converting to TType raised an error. When
    ''' ReturnCastValue is True, it returns the converted value instead. A failed conversion leaves
    ''' WorkValue holding the caller's original, unsubstituted value. Cases with empty bodies, and
    ''' types outside the Select, never raise an error, so they report True.
    ''' </summary>
    Public Function IsCorrectType(ByVal Value As Object, ByVal TType As OleDb.OleDbType, Optional ByVal ReturnCastValue As Boolean = False, Optional ByVal DateFormatMask As String = "", Optional ByVal DateDelimeter As String = "")
        Dim WorkValue As Object = Value
        ' WorkValue was captured before this line, so only the conversions below see the system
        ' variables replaced.
        Value = SubstituteSysVars(Value, False, False, False, Nothing, Nothing)

        DateDelimeter = Trim(DateDelimeter)

        Dim UseFormatMask As String
        If DateFormatMask <> "" Then
            UseFormatMask = DateFormatMask
        Else
            UseFormatMask = DateFormatMask
        End If
        UseFormatMask = Trim(UseFormatMask)

        ' A "{ts" mask also starts with "{t", so both ISO8601 and ANSI become True. That is why
        ' the ISO8601 test comes before the ANSI test, both in the ElseIf chain and in the Switch
        ' calls. Example: "{ts yyyy" strips four characters, leaving " yyyy", and the result is
        ' prefixed with "{ts".
        Dim OPTION_AMER, OPTION_ISO8601, OPTION_ANSI As Boolean
        OPTION_AMER = LCase(Left(UseFormatMask, 2)) = "{d"
        OPTION_ISO8601 = LCase(Left(UseFormatMask, 3)) = "{ts"
        OPTION_ANSI = LCase(Left(UseFormatMask, 2)) = "{t"

        If OPTION_AMER Then
            UseFormatMask = Mid(UseFormatMask, 3)
        ElseIf OPTION_ISO8601 Then
            UseFormatMask = Mid(UseFormatMask, 4)
        ElseIf OPTION_ANSI Then
            UseFormatMask = Mid(UseFormatMask, 3)
        End If


        ' Each conversion that fails sets Err and execution continues. The final Err.Number check
        ' turns that into the True/False result.
        On Error Resume Next
        Select Case TType
            Case OleDb.OleDbType.BigInt : WorkValue = CLng(Value)
            Case OleDb.OleDbType.Binary
            ' CInt(True) is -1, so Math.Abs gives 0 or 1. The value must also pass CBool, or an
            ' error is recorded.
            Case OleDb.OleDbType.Boolean : WorkValue = Math.Abs(CInt(Value)) : Dim DU As Boolean : DU = CBool(Value)
            Case OleDb.OleDbType.BSTR : WorkValue = CStr(Value)
            Case OleDb.OleDbType.Char : WorkValue = CStr(Value)
            Case OleDb.OleDbType.Currency : WorkValue = CDec(Value)
            ' When the mask has no prefix, Switch returns Nothing and the result is the formatted
            ' date alone.
            Case OleDb.OleDbType.Date : WorkValue = Switch(OPTION_AMER, "{d", OPTION_ISO8601, "{ts", OPTION_ANSI, "{t") & Format(CDate(Value), UseFormatMask)
            Case OleDb.OleDbType.DBDate : WorkValue = Switch(OPTION_AMER, "{d", OPTION_ISO8601, "{ts", OPTION_ANSI, "{t") & Format(CDate(Value), UseFormatMask)
            Case OleDb.OleDbType.DBTime : WorkValue = Switch(OPTION_AMER, "{d", OPTION_ISO8601, "{ts", OPTION_ANSI, "{t") & Format(CDate(Value), UseFormatMask)
            Case OleDb.OleDbType.DBTimeStamp : WorkValue = Switch(OPTION_AMER, "{d", OPTION_ISO8601, "{ts", OPTION_ANSI, "{t") & Format(CDate(Value), UseFormatMask)
            Case OleDb.OleDbType.Decimal : WorkValue = CDec(Value)
            Case OleDb.OleDbType.Double : WorkValue = CDbl(Value)
            Case OleDb.OleDbType.Empty
            ' Raising error 5 when Value is not an error value makes the check report False.
            Case OleDb.OleDbType.Error : WorkValue = IsError(Value) : If WorkValue = False Then Err.Raise(5)
            Case OleDb.OleDbType.Guid
            Case OleDb.OleDbType.IDispatch
            Case OleDb.OleDbType.Integer : WorkValue = CLng(Value)
            Case OleDb.OleDbType.IUnknown
            Case OleDb.OleDbType.LongVarBinary
            Case OleDb.OleDbType.LongVarChar : WorkValue = CStr(Value)
            Case OleDb.OleDbType.LongVarWChar : WorkValue = CStr(Value)
            ' Only IsNumeric is tested here. With ReturnCastValue True, a non-numeric value raises
            ' nothing and comes back unchanged.
            Case OleDb.OleDbType.Numeric
                If IsNumeric(Value) Then
                    If ReturnCastValue Then WorkValue = CDbl(Value) Else WorkValue = True
                Else
                    If Not ReturnCastValue Then Err.Raise(5)
                End If
            Case OleDb.OleDbType.SmallInt : WorkValue = CShort(Value)
            Case OleDb.OleDbType.Single : WorkValue = CSng(Value)
            Case OleDb.OleDbType.TinyInt : WorkValue = CSByte(Value)
            Case OleDb.OleDbType.UnsignedBigInt : WorkValue = CULng(Value)
            Case OleDb.OleDbType.UnsignedInt : WorkValue = CUInt(Value)
            Case OleDb.OleDbType.UnsignedSmallInt : WorkValue = CUShort(Value)
            Case OleDb.OleDbType.UnsignedTinyInt : WorkValue = CByte(Value)
            Case CType(132, OleDb.OleDbType)
            Case OleDb.OleDbType.Variant : WorkValue = Value
            Case OleDb.OleDbType.VarBinary
            Case OleDb.OleDbType.VarChar : WorkValue = CStr(Value)
            Case OleDb.OleDbType.VarWChar : WorkValue = CStr(Value)
            Case OleDb.OleDbType.WChar
                WorkValue = CType(Value, String)
        End Select

        If ReturnCastValue Then
            IsCorrectType = WorkValue
        Else
            IsCorrectType = IIf(Err.Number = 0, True, False)
        End If

    End Function


    ''' <summary>
    ''' Creates a COM object from a ProgID. If creation fails, the result stays Nothing, the error
    ''' is not passed on, and RaiseErrorIfCant is not consulted.
    ''' </summary>
    Function TryGetObject(ByVal CLASSID As String, ByVal RaiseErrorIfCant As Boolean)
        On Error Resume Next
        TryGetObject = CreateObject(CLASSID)
        If Err.Number <> 0 Then
            Dim V As String = Err.Description
            On Error GoTo 0
        End If
    End Function

    ''' <summary>
    ''' The first call creates GAPP with an empty argument if it is Nothing. The setting is
    ''' upper-cased before comparing, so "yes" or "Yes" gives True, and anything else, including
    ''' empty, gives False.
    ''' </summary>
    Public Function UseInvertedCommas() As Boolean
        If IsNothing(GAPP) Then GAPP = New CControl("")
        If UCase(GAPP("SQLModeOption1", "Publisher")) = "YES" Then
            UseInvertedCommas = True
        Else
            UseInvertedCommas = False 'As Default
        End If
    End Function

    Public Function IsComponentRegistered(ByVal Name As String, ByVal DummyTestProperty As String) As Boolean
        On Error GoTo Failed
        ' The object is created and one property is read late-bound, then the object is discarded.
        ' DummyTestProperty must name a readable property, or a registered component lands in the
        ' error branch.
        CallByName(CreateObject(Name), DummyTestProperty, CallType.Get) 'Probe
        Return True
Failed:
        ' 429 is the runtime's cannot-create-object error. Any other failure, including a missing
        ' property, is re-raised with vbObjectError and a generic message instead of returning
        ' False.
        If Err.Number = 429 Then
            Return False
        Else
            Err.Raise(vbObjectError, "IsComponentRegistered", "Unexpected Error trying to check library registration.")
        End If
    End Function

End Module
