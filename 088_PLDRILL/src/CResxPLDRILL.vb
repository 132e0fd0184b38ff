''' <summary>
''' Supplies the messages, captions and labels used elsewhere in the DLL as read-only String
''' properties, each of which passes one "PLDRILL.DLL:NAME" key and a fallback text to GetValue. A
''' caller first hands over a Collection of translated strings through ResourcesCollection. GetValue
''' asks IsInObjectCollection whether the key is present and, if so, returns the stored item through
''' CStr, otherwise the fallback. Before any collection is assigned, and for any key it lacks, a
''' property returns its fallback, which for many messages is empty. No property passes substitution
''' arguments, so placeholders come back untouched.
''' </summary>
Friend Class CResxPLDRILL
    ''This object will house all the messages/captions for the DLL.
    Private mclnRes As Collection
    ''' <summary>
    ''' Keeps a reference to the caller's Collection, not a copy of its entries, so items the caller
    ''' adds or removes later show up in the next lookup. Assigning Nothing sends every property
    ''' back to its fallback, because the Item call on a Nothing collection fails inside
    ''' IsInObjectCollection. There is no getter, so the collection cannot be read back through this
    ''' class.
    ''' </summary>
    Public WriteOnly Property ResourcesCollection() As Collection
        Set(ByVal value As Collection)
            mclnRes = value
        End Set
    End Property
    ''' <summary>
    ''' An empty fallback means this text exists only if the collection holds the key; otherwise
    ''' callers receive "" rather than Nothing or an error.
    ''' </summary>
    Public ReadOnly Property SELECT_RANGE_HEADER() As String
        Get
            Return GetValue("PLDRILL.DLL:SELECT_RANGE_HEADER", "")
        End Get
    End Property
    Public ReadOnly Property SELECT_RANGE() As String
        Get
            Return GetValue("PLDRILL.DLL:SELECT_RANGE", "")
        End Get
    End Property
    Public ReadOnly Property REQUIRES_OPEN_WORKBOOK() As String
        Get
            Return GetValue("PLDRILL.DLL:REQUIRES_OPEN_WORKBOOK", "")
        End Get
    End Property
    Public ReadOnly Property DRILL_DOWN_DEF_NOT_DEFINED_CREATE_NOW() As String
        Get
            ' This question carries a full English fallback, while
            ' DRILL_DOWN_DEF_NOT_DEFINED_CREATE_NOW_HEADER below falls back to "". Without
            ' resources, this property therefore still returns the sentence while its header
            ' partner returns "".
            Return GetValue("PLDRILL.DLL:DRILL_DOWN_DEF_NOT_DEFINED_CREATE_NOW", "The drill down tool needs to make changes to the workbook to include drill down definitions. Would you like to continue?")
        End Get
    End Property
    Public ReadOnly Property DRILL_DOWN_DEF_NOT_DEFINED_CREATE_NOW_HEADER() As String
        Get
            Return GetValue("PLDRILL.DLL:DRILL_DOWN_DEF_NOT_DEFINED_CREATE_NOW_HEADER", "")
        End Get
    End Property
    Public ReadOnly Property DEFINED_NAME_DOES_NOT_EXIST() As String
        Get
            Return GetValue("PLDRILL.DLL:DEFINED_NAME_DOES_NOT_EXIST", "")
        End Get
    End Property
    Public ReadOnly Property MISSING() As String
        Get
            Return GetValue("PLDRILL.DLL:MISSING", "")
        End Get
    End Property
    Public ReadOnly Property PIVOT_TABLE_FORMAT_WIZARD() As String
        Get
            Return GetValue("PLDRILL.DLL:PIVOT_TABLE_FORMAT_WIZARD", "")
        End Get
    End Property
    Public ReadOnly Property GENERAL_ERROR() As String
        Get
            ' Like ERROR_OCCURED further down, this falls back to "", so an error text drawn from
            ' either one is blank until the collection supplies the key.
            Return GetValue("PLDRILL.DLL:GENERAL_ERROR", "")
        End Get
    End Property
    ''' <summary>
    ''' The BTN properties from here to BTNABOUTREPORTTOOLS all have English fallbacks, so they
    ''' return readable text even before ResourcesCollection is set.
    ''' </summary>
    Public ReadOnly Property BTNDRILLDOWN() As String
        Get
            Return GetValue("PLDRILL.DLL:BTNDRILLDOWN", "Drill-Down")
        End Get
    End Property
    Public ReadOnly Property BTNHIDEZEROROWS() As String
        Get
            Return GetValue("PLDRILL.DLL:BTNHIDEZEROROWS", "Hide Zero Rows")
        End Get
    End Property
    Public ReadOnly Property BTNQUICKPIVOT() As String
        Get
            Return GetValue("PLDRILL.DLL:BTNQUICKPIVOT", "Quick Pivot")
        End Get
    End Property
    Public ReadOnly Property BTNFORMATPIVOT() As String
        Get
            Return GetValue("PLDRILL.DLL:BTNFORMATPIVOT", "Format Pivot")
        End Get
    End Property
    Public ReadOnly Property BTNADDACCOUNTS() As String
        Get
            Return GetValue("PLDRILL.DLL:BTNADDACCOUNTS", "Add Accounts")
        End Get
    End Property
    Public ReadOnly Property BTNABOUTREPORTTOOLS() As String
        Get
            ' Has the same fallback as HEADER_ABOUT_REPORT_TOOLS but a separate key, so a
            ' translation can give the two different wording.
            Return GetValue("PLDRILL.DLL:BTNABOUTREPORTTOOLS", "About Report Tools")
        End Get
    End Property
    Public ReadOnly Property LBLREPORTTOOLS() As String
        Get
            Return GetValue("PLDRILL.DLL:LBLREPORTTOOLS", "Report Tools")
        End Get
    End Property
    Public ReadOnly Property cmdOk() As String
        Get
            ' Reads CMDOK, independent of BTNOK below even though both fall back to "OK"; the
            ' collection must hold both keys to change both texts.
            Return GetValue("PLDRILL.DLL:CMDOK", "OK")
        End Get
    End Property
    Public ReadOnly Property CMDSYSTEMINFO() As String
        Get
            Return GetValue("PLDRILL.DLL:CMDSYSTEMINFO", "")
        End Get
    End Property
    Public ReadOnly Property ENTER_DRILL_DOWN_ID() As String
        Get
            Return GetValue("PLDRILL.DLL:ENTER_DRILL_DOWN_ID", "")
        End Get
    End Property
    Public ReadOnly Property ENTER_DELIMETED_LIST() As String
        Get
            ' Only this exact key text finds an entry, letter case aside; a collection entry
            ' spelled any other way is not matched and "" is returned.
            Return GetValue("PLDRILL.DLL:ENTER_DELIMETED_LIST", "")
        End Get
    End Property
    Public ReadOnly Property SELECT_SOURCE_WORKSHEET() As String
        Get
            Return GetValue("PLDRILL.DLL:SELECT_SOURCE_WORKSHEET", "")
        End Get
    End Property
    Public ReadOnly Property PROVIDE_NAME() As String
        Get
            Return GetValue("PLDRILL.DLL:PROVIDE_NAME", "")
        End Get
    End Property
    Public ReadOnly Property PROVIDE_CODE() As String
        Get
            Return GetValue("PLDRILL.DLL:PROVIDE_CODE", "")
        End Get
    End Property
    Public ReadOnly Property NEW_DRILL_DEF() As String
        Get
            Return GetValue("PLDRILL.DLL:NEW_DRILL_DEF", "")
        End Get
    End Property
    Public ReadOnly Property LBLDRILLDOWNCODE() As String
        Get
            ' An "&" in a fallback stays in the returned string. When the text is used as a
            ' Windows Forms caption, the "&" marks the next letter as the access key, so here C
            ' becomes the shortcut, and "&&" would be needed to show a literal ampersand.
            Return GetValue("PLDRILL.DLL:LBLDRILLDOWNCODE", "Drill Down Defined &Code")
        End Get
    End Property
    Public ReadOnly Property LBLDRILLDOWNNAME() As String
        Get
            Return GetValue("PLDRILL.DLL:LBLDRILLDOWNNAME", "&Drill Down Descriptive Name")
        End Get
    End Property
    Public ReadOnly Property LBLREPORTCODE() As String
        Get
            Return GetValue("PLDRILL.DLL:LBLREPORTCODE", "&Report ID/Code")
        End Get
    End Property
    Public ReadOnly Property lblSourceSheet() As String
        Get
            Return GetValue("PLDRILL.DLL:LBLSOURCESHEET", "&Source Sheet")
        End Get
    End Property
    Public ReadOnly Property LBLREPORTPARAMETERCOLUMNS() As String
        Get
            Return GetValue("PLDRILL.DLL:LBLREPORTPARAMETERCOLUMNS", "Report &Parameter Columns (semi-colon delimited)")
        End Get
    End Property
    Public ReadOnly Property CHKDRILLTODATA() As String
        Get
            Return GetValue("PLDRILL.DLL:CHKDRILLTODATA", "Quick Drill down Data to Data Window")
        End Get
    End Property
    Public ReadOnly Property CHKDRILLTOREPORT() As String
        Get
            Return GetValue("PLDRILL.DLL:CHKDRILLTOREPORT", "Drill down Data to Report Workbook")
        End Get
    End Property
    Public ReadOnly Property BTNOK() As String
        Get
            Return GetValue("PLDRILL.DLL:BTNOK", "OK")
        End Get
    End Property
    Public ReadOnly Property BTNCANCEL() As String
        Get
            Return GetValue("PLDRILL.DLL:BTNCANCEL", "Cancel")
        End Get
    End Property
    Public ReadOnly Property FORM_HEADER_TEXT() As String
        Get
            Return GetValue("PLDRILL.DLL:FORM_HEADER_TEXT", "Configure Drill Down")
        End Get
    End Property
    Public ReadOnly Property SELECT_DRILL_DOWN() As String
        Get
            Return GetValue("PLDRILL.DLL:SELECT_DRILL_DOWN", "")
        End Get
    End Property
    Public ReadOnly Property CONFIRM_DELETE_DRILLDOWN() As String
        Get
            Return GetValue("PLDRILL.DLL:CONFIRM_DELETE_DRILLDOWN", "")
        End Get
    End Property
    ''' <summary>
    ''' CONFIRM_DELETE_DRILLDOWN and this header key both fall back to "", so both return empty text
    ''' unless the collection holds the pair.
    ''' </summary>
    Public ReadOnly Property CONFIRM_DELETE_DRILLDOWN_HEADER() As String
        Get
            Return GetValue("PLDRILL.DLL:CONFIRM_DELETE_DRILLDOWN_HEADER", "")
        End Get
    End Property
    Public ReadOnly Property SELECT_ITEM_TO_DELETE() As String
        Get
            Return GetValue("PLDRILL.DLL:SELECT_ITEM_TO_DELETE", "")
        End Get
    End Property
    Public ReadOnly Property DEBUG_DRILL_COMMAND() As String
        Get
            Return GetValue("PLDRILL.DLL:DEBUG_DRILL_COMMAND", "")
        End Get
    End Property


    Public ReadOnly Property COLDESCRIPTION() As String
        Get
            ' Each COL property falls back to a short English heading. When the collection has the
            ' key, its item replaces the fallback outright and is never merged with it.
            Return GetValue("PLDRILL.DLL:COLDESCRIPTION", "Description")
        End Get
    End Property
    Public ReadOnly Property COLREPORTID() As String
        Get
            Return GetValue("PLDRILL.DLL:COLREPORTID", "Report ID")
        End Get
    End Property
    Public ReadOnly Property COLPARAMETERCOLUMNS() As String
        Get
            Return GetValue("PLDRILL.DLL:COLPARAMETERCOLUMNS", "Parameter Columns")
        End Get
    End Property
    Public ReadOnly Property COLSOURCESHEET() As String
        Get
            Return GetValue("PLDRILL.DLL:COLSOURCESHEET", "Source Sheet")
        End Get
    End Property
    Public ReadOnly Property COLTOSCREEN() As String
        Get
            Return GetValue("PLDRILL.DLL:COLTOSCREEN", "To Screen")
        End Get
    End Property
    Public ReadOnly Property COLDEFINEDNAME() As String
        Get
            Return GetValue("PLDRILL.DLL:COLDEFINEDNAME", "Defined Name")
        End Get
    End Property
    Public ReadOnly Property COLPARMCOL() As String
        Get
            Return GetValue("PLDRILL.DLL:COLPARMCOL", "Param Col")
        End Get
    End Property
    Public ReadOnly Property COLVALUE() As String
        Get
            Return GetValue("PLDRILL.DLL:COLVALUE", "Value")
        End Get
    End Property
    Public ReadOnly Property MISSING_SHEET() As String
        Get
            Return GetValue("PLDRILL.DLL:MISSING_SHEET", "Missing Sheet.")
        End Get
    End Property
    Public ReadOnly Property SELECTED_ROW() As String
        Get
            Return GetValue("PLDRILL.DLL:SELECTED_ROW", "Selected Row")
        End Get
    End Property
    ''' <summary>
    ''' NAMED_RANGE_EXISTS and NAMED_RANGE_EXISTS_SPECIFIED further down are separate keys, each
    ''' falling back to "". An entry for one in the collection does not stand in for the other.
    ''' </summary>
    Public ReadOnly Property NAMED_RANGE_EXISTS() As String
        Get
            Return GetValue("PLDRILL.DLL:NAMED_RANGE_EXISTS", "")
        End Get
    End Property

    Public ReadOnly Property FORM_HEADER_TEXT_QUICK_PIVOT() As String
        Get
            Return GetValue("PLDRILL.DLL:FORM_HEADER_TEXT_QUICK_PIVOT", "Quick Pivot Wizard")
        End Get
    End Property
    Public ReadOnly Property cmdDelete() As String
        Get
            Return GetValue("PLDRILL.DLL:CMDDELETE", "&Delete")
        End Get
    End Property
    Public ReadOnly Property CMDEDIT() As String
        Get
            Return GetValue("PLDRILL.DLL:CMDEDIT", "&Edit")
        End Get
    End Property
    Public ReadOnly Property cmdAdd() As String
        Get
            Return GetValue("PLDRILL.DLL:CMDADD", "&Add")
        End Get
    End Property
    Public ReadOnly Property CMDEXECUTE() As String
        Get
            Return GetValue("PLDRILL.DLL:CMDEXECUTE", "E&xecute")
        End Get
    End Property
    Public ReadOnly Property CMDCLOSE() As String
        Get
            ' Falls back to "", while cmdCancel further down falls back to the word "Close" under
            ' key CMDCANCEL; the two are unrelated lookups.
            Return GetValue("PLDRILL.DLL:CMDCLOSE", "")
        End Get
    End Property

    Public ReadOnly Property lblSelectedRow() As String
        Get
            Return GetValue("PLDRILL.DLL:LBLSELECTEDROW", "")
        End Get
    End Property
    Public ReadOnly Property NO_DATA_FIELDS_SELECTED() As String
        Get
            Return GetValue("PLDRILL.DLL:NO_DATA_FIELDS_SELECTED", "")
        End Get
    End Property
    Public ReadOnly Property NO_SOURCE_DATA_RANGE_SELECTED() As String
        Get
            Return GetValue("PLDRILL.DLL:NO_SOURCE_DATA_RANGE_SELECTED", "")
        End Get
    End Property
    Public ReadOnly Property FORM_HEADER_TEXT_ADD_ACC_WIZ() As String
        Get
            Return GetValue("PLDRILL.DLL:FORM_HEADER_TEXT_ADD_ACC_WIZ", "Wizard")
        End Get
    End Property
    Public ReadOnly Property cmdCancel() As String
        Get
            ' Key CMDCANCEL defaults to "Close", whereas BTNCANCEL defaults to "Cancel". Each key
            ' is looked up on its own, so translating one leaves the other unchanged.
            Return GetValue("PLDRILL.DLL:CMDCANCEL", "Close")
        End Get
    End Property
    Public ReadOnly Property lblRowColor() As String
        Get
            Return GetValue("PLDRILL.DLL:LBLROWCOLOR", "Row Field Heading Color")
        End Get
    End Property
    Public ReadOnly Property LBLCOLOMNCOLOR() As String
        Get
            ' The key is matched character for character apart from case, so a resource entry must
            ' use LBLCOLOMNCOLOR exactly as written here.
            Return GetValue("PLDRILL.DLL:LBLCOLOMNCOLOR", "Column Field Heading Color")
        End Get
    End Property
    Public ReadOnly Property LBLPAGEPAGE() As String
        Get
            Return GetValue("PLDRILL.DLL:LBLPAGEPAGE", "Page Field Heading Color")
        End Get
    End Property
    Public ReadOnly Property CHKSUMDEFAULT() As String
        Get
            Return GetValue("PLDRILL.DLL:CHKSUMDEFAULT", "Sum by Default")
        End Get
    End Property
    Public ReadOnly Property chkNoGridlines() As String
        Get
            Return GetValue("PLDRILL.DLL:CHKNOGRIDLINES", "No Gridlines on Sheet")
        End Get
    End Property
    Public ReadOnly Property CHKFREEZEWINDOWPANE() As String
        Get
            Return GetValue("PLDRILL.DLL:CHKFREEZEWINDOWPANE", "Freeze Window Pane for Data")
        End Get
    End Property
    Public ReadOnly Property LBLZOOMSHEET() As String
        Get
            ' The "%" here is followed by ":", not a digit, so it never matches GetValue's
            ' markers. Even a call such as GetValue("PLDRILL.DLL:LBLZOOMSHEET", "Zoom Sheet to
            ' %:", 150) looks for "%1", finds none and returns the text unchanged.
            Return GetValue("PLDRILL.DLL:LBLZOOMSHEET", "Zoom Sheet to %:")
        End Get
    End Property
    Public ReadOnly Property chkApplyNumberFormat() As String
        Get
            Return GetValue("PLDRILL.DLL:CHKAPPLYNUMBERFORMAT", "Apply Number Format:")
        End Get
    End Property
    Public ReadOnly Property chkHideBlanks() As String
        Get
            Return GetValue("PLDRILL.DLL:CHKHIDEBLANKS", "Hide Blanks")
        End Get
    End Property
    Public ReadOnly Property CHKGRANTTOTALCOLUMNS() As String
        Get
            Return GetValue("PLDRILL.DLL:CHKGRANTTOTALCOLUMNS", "Grand Total Columns")
        End Get
    End Property
    Public ReadOnly Property CHKGRANTTOTALROWS() As String
        Get
            Return GetValue("PLDRILL.DLL:CHKGRANTTOTALROWS", "Grand Total Rows")
        End Get
    End Property
    Public ReadOnly Property CHKSUBTOTALROW() As String
        Get
            Return GetValue("PLDRILL.DLL:CHKSUBTOTALROW", "Sub Total Row Fields")
        End Get
    End Property
    Public ReadOnly Property CHKAUTOSORTFIELDS() As String
        Get
            Return GetValue("PLDRILL.DLL:CHKAUTOSORTFIELDS", "Auto Sort Fields")
        End Get
    End Property
    Public ReadOnly Property chkReusePivotCache() As String
        Get
            Return GetValue("PLDRILL.DLL:CHKREUSEPIVOTCACHE", "Reuse Pivot Caches")
        End Get
    End Property
    Public ReadOnly Property CHKREPORTHEADING() As String
        Get
            Return GetValue("PLDRILL.DLL:CHKREPORTHEADING", "Report Heading")
        End Get
    End Property

    Public ReadOnly Property CMDSAVESETTINGS() As String
        Get
            Return GetValue("PLDRILL.DLL:CMDSAVESETTINGS", "Save Settings")
        End Get
    End Property
    Public ReadOnly Property CMDDEFAULTS() As String
        Get
            Return GetValue("PLDRILL.DLL:CMDDEFAULTS", "Defaults")
        End Get
    End Property
    Public ReadOnly Property chkBold() As String
        Get
            Return GetValue("PLDRILL.DLL:CHKBOLD", "Bold")
        End Get
    End Property
    Public ReadOnly Property LBLPIVOTS() As String
        Get
            Return GetValue("PLDRILL.DLL:LBLPIVOTS", "")
        End Get
    End Property
    Public ReadOnly Property TABOPTIONS() As String
        Get
            Return GetValue("PLDRILL.DLL:TABOPTIONS", "")
        End Get
    End Property
    Public ReadOnly Property CHKUSEREPORTCODE() As String
        Get
            Return GetValue("PLDRILL.DLL:CHKUSEREPORTCODE", "Use Report Code")
        End Get
    End Property
    Public ReadOnly Property lblSelectTip() As String
        Get
            ' GetValue fills only %1-style markers, and this getter passes it no arguments anyway.
            ' The text therefore comes back with {0} intact, and filling that marker is left to
            ' whoever receives the string.
            Return GetValue("PLDRILL.DLL:LBLSELECTTIP", "Place your mouse over the desired {0} in the Excel Sheet and select it")
        End Get
    End Property
    Public ReadOnly Property cmdBack() As String
        Get
            Return GetValue("PLDRILL.DLL:CMDBACK", "Back")
        End Get
    End Property
    Public ReadOnly Property cmdSelectAll() As String
        Get
            Return GetValue("PLDRILL.DLL:CMDSELECTALL", "Select All")
        End Get
    End Property
    Public ReadOnly Property cmdClearAll() As String
        Get
            Return GetValue("PLDRILL.DLL:CMDCLEARALL", "Clear All")
        End Get
    End Property
    Public ReadOnly Property SELECT_SOURCE_LOOKUP() As String
        Get
            ' These SELECT_*_LOOKUP keys fall back to "", whereas the MSG_SELECT_* properties
            ' further down carry English fallbacks under different keys. The two sets are looked
            ' up independently.
            Return GetValue("PLDRILL.DLL:SELECT_SOURCE_LOOKUP", "")
        End Get
    End Property
    Public ReadOnly Property SELECT_SOURCE_LOOKUP_HEADER() As String
        Get
            Return GetValue("PLDRILL.DLL:SELECT_SOURCE_LOOKUP_HEADER", "")
        End Get
    End Property
    Public ReadOnly Property SELECT_TARGET_LOOKUP() As String
        Get
            Return GetValue("PLDRILL.DLL:SELECT_TARGET_LOOKUP", "")
        End Get
    End Property
    Public ReadOnly Property SELECT_TARGET_LOOKUP_HEADER() As String
        Get
            Return GetValue("PLDRILL.DLL:SELECT_TARGET_LOOKUP_HEADER", "")
        End Get
    End Property
    Public ReadOnly Property SELECT_ROW_LOOKUP_INSERT() As String
        Get
            Return GetValue("PLDRILL.DLL:SELECT_ROW_LOOKUP_INSERT", "")
        End Get
    End Property
    Public ReadOnly Property SELECT_ROW_LOOKUP_INSERT_HEADER() As String
        Get
            Return GetValue("PLDRILL.DLL:SELECT_ROW_LOOKUP_INSERT_HEADER", "")
        End Get
    End Property
    Public ReadOnly Property SELECT_ROW_LOOKUP() As String
        Get
            Return GetValue("PLDRILL.DLL:SELECT_ROW_LOOKUP", "")
        End Get
    End Property
    Public ReadOnly Property SELECT_ROW_LOOKUP_HEADER() As String
        Get
            Return GetValue("PLDRILL.DLL:SELECT_ROW_LOOKUP_HEADER", "")
        End Get
    End Property
    Public ReadOnly Property SELECT_ACCOUNTS_HEADER() As String
        Get
            Return GetValue("PLDRILL.DLL:SELECT_ACCOUNTS_HEADER", "")
        End Get
    End Property
    Public ReadOnly Property LBLMISSINGACCOUNT() As String
        Get
            ' Carries two markers, {0} and {1}, and neither is filled here. If a translated entry
            ' used %1 and %2 instead, those would also stay in place, because the getter gives
            ' GetValue no StringArgs.
            Return GetValue("PLDRILL.DLL:LBLMISSINGACCOUNT", "Select Account Numbers To Insert In {0}. Formulae will be copied from row {1}")
        End Get
    End Property

    Public ReadOnly Property lblInstruct() As String
        Get
            ' Has the same fallback as lblSelectTip but is read through its own key LBLINSTRUCT,
            ' so the two texts can differ once translated.
            Return GetValue("PLDRILL.DLL:LBLINSTRUCT", "Place your mouse over the desired {0} in the Excel Sheet and select it")
        End Get
    End Property
    Public ReadOnly Property SELECT_SOURCE_SHEET() As String
        Get
            Return GetValue("PLDRILL.DLL:SELECT_SOURCE_SHEET", "")
        End Get
    End Property
    Public ReadOnly Property CBOTYPE_ITEM1() As String
        Get
            ' The square brackets are part of the fallback text itself; nothing here adds or
            ' removes them.
            Return GetValue("PLDRILL.DLL:CBOTYPE_ITEM1", "[All]")
        End Get
    End Property
    Public ReadOnly Property CBOTYPE_ITEM2() As String
        Get
            Return GetValue("PLDRILL.DLL:CBOTYPE_ITEM2", "Balance Sheet")
        End Get
    End Property
    Public ReadOnly Property CBOTYPE_ITEM3() As String
        Get
            Return GetValue("PLDRILL.DLL:CBOTYPE_ITEM3", "Income Statement")
        End Get
    End Property
    Public ReadOnly Property COL_ACC_CODE() As String
        Get
            Return GetValue("PLDRILL.DLL:COL_ACC_CODE", "")
        End Get
    End Property
    Public ReadOnly Property LBLWORKSHEET() As String
        Get
            Return GetValue("PLDRILL.DLL:LBLWORKSHEET", "WorkSheet")
        End Get
    End Property
    Public ReadOnly Property lblRange() As String
        Get
            Return GetValue("PLDRILL.DLL:LBLRANGE", "Column")
        End Get
    End Property
    Public ReadOnly Property lblStep() As String
        Get
            ' The step number "1." is part of the fallback string, so a translated entry replaces
            ' it together with the rest of the text.
            Return GetValue("PLDRILL.DLL:LBLSTEP", "1. Select Source Accounts")
        End Get
    End Property
    Public ReadOnly Property GROUP_BOX_RANGE() As String
        Get
            Return GetValue("PLDRILL.DLL:GROUP_BOX_RANGE", "Select Range")
        End Get
    End Property
    Public ReadOnly Property GROUP_BOX_MISSING_ACC() As String
        Get
            Return GetValue("PLDRILL.DLL:GROUP_BOX_MISSING_ACC", "Insert Missing Accounts")
        End Get
    End Property
    Public ReadOnly Property lblInsertRow() As String
        Get
            Return GetValue("PLDRILL.DLL:LBLINSERTROW", "Insert at Row")
        End Get
    End Property
    Public ReadOnly Property chkHighlight() As String
        Get
            Return GetValue("PLDRILL.DLL:CHKHIGHLIGHT", "Remove Highlight")
        End Get
    End Property
    Public ReadOnly Property ERROR_OCCURED() As String
        Get
            Return GetValue("PLDRILL.DLL:ERROR_OCCURED", "")
        End Get
    End Property
    Public ReadOnly Property FORM_ZEROING_HEADER_TEXT() As String
        Get
            Return GetValue("PLDRILL.DLL:FORM_ZEROING_HEADER_TEXT", "Enter Ranges for Hiding Zero Rows")
        End Get
    End Property
    Public ReadOnly Property lblRowSelection() As String
        Get
            Return GetValue("PLDRILL.DLL:LBLROWSELECTION", "&Row Range")
        End Get
    End Property
    Public ReadOnly Property lblColumn() As String
        Get
            Return GetValue("PLDRILL.DLL:LBLCOLUMN", "Column with &Values")
        End Get
    End Property
    Public ReadOnly Property ENSURE_LASTEST_EVDAVIA_VERSION() As String
        Get
            Return GetValue("PLDRILL.DLL:ENSURE_LASTEST_EVDAVIA_VERSION", "")
        End Get
    End Property
    Public ReadOnly Property ENSURE_LASTEST_EVDAVIA_VERSION_HEADER() As String
        Get
            Return GetValue("PLDRILL.DLL:ENSURE_LASTEST_EVDAVIA_VERSION_HEADER", "")
        End Get
    End Property
    Public ReadOnly Property TOOLTIPTEXT() As String
        Get
            Return GetValue("PLDRILL.DLL:TOOLTIPTEXT", "")
        End Get
    End Property
    Public ReadOnly Property NAMED_RANGE_DOES_NOT_EXIST() As String
        Get
            Return GetValue("PLDRILL.DLL:NAMED_RANGE_DOES_NOT_EXIST", "")
        End Get
    End Property
    Public ReadOnly Property SPECIFIED_WORKSHEET_DOES_NOT_EXIST() As String
        Get
            Return GetValue("PLDRILL.DLL:SPECIFIED_WORKSHEET_DOES_NOT_EXIST", "")
        End Get
    End Property
    Public ReadOnly Property SPECIFIED_PIVOTTABLE_DOES_NOT_EXIST() As String
        Get
            Return GetValue("PLDRILL.DLL:SPECIFIED_PIVOTTABLE_DOES_NOT_EXIST", "")
        End Get
    End Property
    Public ReadOnly Property ERROR_NAMING_COLUMN_INDEX() As String
        Get
            ' ERROR_NAMING_COLUMN_INDEX and ERROR_NAMING_ROW_INDEX are independent keys with empty
            ' fallbacks. No markers are filled in either, since no arguments are passed.
            Return GetValue("PLDRILL.DLL:ERROR_NAMING_COLUMN_INDEX", "")
        End Get
    End Property
    Public ReadOnly Property ERROR_NAMING_ROW_INDEX() As String
        Get
            Return GetValue("PLDRILL.DLL:ERROR_NAMING_ROW_INDEX", "")
        End Get
    End Property
    Public ReadOnly Property NAMED_RANGE_EXISTS_SPECIFIED() As String
        Get
            Return GetValue("PLDRILL.DLL:NAMED_RANGE_EXISTS_SPECIFIED", "")
        End Get
    End Property
    Public ReadOnly Property NAMED_RANGE_DOES_NOT_EXIST_SPECIFIED() As String
        Get
            Return GetValue("PLDRILL.DLL:NAMED_RANGE_DOES_NOT_EXIST_SPECIFIED", "")
        End Get
    End Property
    Public ReadOnly Property PIVOT_SELECT_COLUMN() As String
        Get
            Return GetValue("PLDRILL.DLL:PIVOT_SELECT_COLUMN", "")
        End Get
    End Property
    Public ReadOnly Property PIVOT_SELECT_ROW() As String
        Get
            Return GetValue("PLDRILL.DLL:PIVOT_SELECT_ROW", "")
        End Get
    End Property
    Public ReadOnly Property ERROR_DELETING_SHEET() As String
        Get
            Return GetValue("PLDRILL.DLL:ERROR_DELETING_SHEET", "")
        End Get
    End Property
    Public ReadOnly Property EXCEL_LANGUAGE_PACK_WORD() As String
        Get
            Return GetValue("PLDRILL.DLL:EXCEL_LANGUAGE_PACK_WORD", "")
        End Get
    End Property
    Public ReadOnly Property STR_CBARNAME() As String
        Get
            ' STR_CBARNAME, STR_MENUNAME and STR_ITEMNAME all fall back to "", so any name built
            ' from them is empty until the collection supplies all three keys.
            Return GetValue("PLDRILL.DLL:STR_CBARNAME", "")
        End Get
    End Property
    Public ReadOnly Property STR_MENUNAME() As String
        Get
            Return GetValue("PLDRILL.DLL:STR_MENUNAME", "")
        End Get
    End Property
    Public ReadOnly Property STR_ITEMNAME() As String
        Get
            Return GetValue("PLDRILL.DLL:STR_ITEMNAME", "")
        End Get
    End Property
    Public ReadOnly Property COULD_NOT_RETURN_OBJECT() As String
        Get
            Return GetValue("PLDRILL.DLL:COULD_NOT_RETURN_OBJECT", "")
        End Get
    End Property
    Public ReadOnly Property LBL_SOURCE_SHEET() As String
        Get
            ' This is a third source-sheet text in this class. lblSourceSheet falls back to
            ' "&Source Sheet" and COLSOURCESHEET to "Source Sheet", each under its own key, so the
            ' three are translated separately.
            Return GetValue("PLDRILL.DLL:LBL_SOURCE_SHEET", "Source Sheet")
        End Get
    End Property
    Public ReadOnly Property LBL_SOURCE_DATA() As String
        Get
            Return GetValue("PLDRILL.DLL:LBL_SOURCE_DATA", "Source Data")
        End Get
    End Property
    Public ReadOnly Property LBL_TARGET_PIVOT_LOATION() As String
        Get
            Return GetValue("PLDRILL.DLL:LBL_TARGET_PIVOT_LOATION", "Target Location for Pivot Table")
        End Get
    End Property
    Public ReadOnly Property LBL_NEW_SHEET() As String
        Get
            Return GetValue("PLDRILL.DLL:LBL_NEW_SHEET", "New Sheet")
        End Get
    End Property
    Public ReadOnly Property LBL_PIVOT_TABLE_NAME() As String
        Get
            Return GetValue("PLDRILL.DLL:LBL_PIVOT_TABLE_NAME", "Pivot Table Name")
        End Get
    End Property
    Public ReadOnly Property LBL_ROW_FIELDS() As String
        Get
            Return GetValue("PLDRILL.DLL:LBL_ROW_FIELDS", "Row Fields")
        End Get
    End Property
    Public ReadOnly Property LBL_COLUMN_FIELDS() As String
        Get
            Return GetValue("PLDRILL.DLL:LBL_COLUMN_FIELDS", "Column fields")
        End Get
    End Property
    Public ReadOnly Property LBL_PAGE_FIELDS() As String
        Get
            Return GetValue("PLDRILL.DLL:LBL_PAGE_FIELDS", "Page Fields")
        End Get
    End Property
    Public ReadOnly Property LBL_DATA_FIELDS() As String
        Get
            Return GetValue("PLDRILL.DLL:LBL_DATA_FIELDS", "Data Fields")
        End Get
    End Property
    Public ReadOnly Property MSG_SELECT_SOURCE_LOOKUP() As String
        Get
            ' VB string literals have no backslash escapes, so the fallback holds the characters
            ' \\n\\l exactly as typed. GetValue returns them unchanged, and any conversion of them
            ' is left to whoever displays the text.
            Return GetValue("PLDRILL.DLL:MSG_SELECT_SOURCE_LOOKUP", "Please select the Source Lookup Sheet and Account Column from the Lookup Sheet. \\n\\l This is the Column that contains your Account Numbers in the Source Lookup sheet.")
        End Get
    End Property
    Public ReadOnly Property MSG_SELECT_SOURCE_LOOKUP_HEADER() As String
        Get
            ' The header fallbacks of the MSG_ pairs are short titles without any \\n\\l markers.
            Return GetValue("PLDRILL.DLL:MSG_SELECT_SOURCE_LOOKUP_HEADER", "Select Lookup Sheet Account Column")
        End Get
    End Property
    Public ReadOnly Property MSG_SELECT_TARGET_SHEET() As String
        Get
            Return GetValue("PLDRILL.DLL:MSG_SELECT_TARGET_SHEET", "Please select the Target Layout Sheet and the Column that contains the Account numbers in this sheet.")
        End Get
    End Property
    Public ReadOnly Property MSG_SELECT_TARGET_SHEET_HEADER() As String
        Get
            Return GetValue("PLDRILL.DLL:MSG_SELECT_TARGET_SHEET_HEADER", "Select Target Account Column")
        End Get
    End Property
    Public ReadOnly Property MSG_SELECT_INSERT_TARGET() As String
        Get
            Return GetValue("PLDRILL.DLL:MSG_SELECT_INSERT_TARGET", "Please select a Row on the Target Sheet where the new Account rows will be inserted. \\n\\l Note that all rows below this will be shifted down.")
        End Get
    End Property
    Public ReadOnly Property MSG_SELECT_INSERT_TARGET_HEADER() As String
        Get
            Return GetValue("PLDRILL.DLL:MSG_SELECT_INSERT_TARGET_HEADER", "Select the Row to Insert At")
        End Get
    End Property
    Public ReadOnly Property MSG_SELECT_COPY_TARGET() As String
        Get
            ' Three sentences are joined by two \\n\\l markers and returned as a single string
            ' through the same lookup as every other property.
            Return GetValue("PLDRILL.DLL:MSG_SELECT_COPY_TARGET", "Please select a Row in the Target Sheet that contains the Formulae and Formatting that should be used as a template for the newly inserted rows. \\n\\l The Formulae from this row will be copied to all the inserted rows and adjusted for the inserted accounts. \\n\\l The formatting for the new rows will also be taken from this row.")
        End Get
    End Property
    Public ReadOnly Property MSG_SELECT_COPY_TARGET_HEADER() As String
        Get
            Return GetValue("PLDRILL.DLL:MSG_SELECT_COPY_TARGET_HEADER", "Select a Row with Formulae to Copy")
        End Get
    End Property
    Public ReadOnly Property CMD_INSERT_CAPTION() As String
        Get
            Return GetValue("PLDRILL.DLL:CMD_INSERT_CAPTION", "Insert")
        End Get
    End Property
    Public ReadOnly Property MSG_SELECT_INSERT_ACCOUNTS() As String
        Get
            Return GetValue("PLDRILL.DLL:MSG_SELECT_INSERT_ACCOUNTS", "Select the Accounts to Insert")
        End Get
    End Property
    Public ReadOnly Property MSG_SELECT_SOURCE_SHEET() As String
        Get
            Return GetValue("PLDRILL.DLL:MSG_SELECT_SOURCE_SHEET", "Please select a source sheet")
        End Get
    End Property
    Public ReadOnly Property MSG_INSTRUCT_ROW() As String
        Get
            Return GetValue("PLDRILL.DLL:MSG_INSTRUCT_ROW", "Row")
        End Get
    End Property
    Public ReadOnly Property HEADER_ABOUT_REPORT_TOOLS() As String
        Get
            Return GetValue("PLDRILL.DLL:HEADER_ABOUT_REPORT_TOOLS", "About Report Tools")
        End Get
    End Property
    Public ReadOnly Property MSG_REPORT_TOOLS_UNLOADED() As String
        Get
            Return GetValue("PLDRILL.DLL:MSG_REPORT_TOOLS_UNLOADED", "There are no Reports currently loaded and therefore there are no further details available")
        End Get
    End Property
    Public ReadOnly Property CMD_NEXT() As String
        Get
            Return GetValue("PLDRILL.DLL:CMD_NEXT", "Next")
        End Get
    End Property
    Public ReadOnly Property COL_ACCT_CODE() As String
        Get
            ' COL_ACCT_CODE is a different key from COL_ACC_CODE above, which falls back to "";
            ' this one falls back to "Acct Code".
            Return GetValue("PLDRILL.DLL:COL_ACCT_CODE", "Acct Code")
        End Get
    End Property
    Public ReadOnly Property COL_ACCT_TYPE() As String
        Get
            Return GetValue("PLDRILL.DLL:COL_ACCT_TYPE", "Type")
        End Get
    End Property
    Public ReadOnly Property COL_ACCT_DESC() As String
        Get
            Return GetValue("PLDRILL.DLL:COL_ACCT_DESC", "Acct Desc")
        End Get
    End Property
    Public ReadOnly Property COL_ACCT_CAT_CODE() As String
        Get
            Return GetValue("PLDRILL.DLL:COL_ACCT_CAT_CODE", "Cat Code")
        End Get
    End Property
    Public ReadOnly Property COL_ACCT_CAT_DESC() As String
        Get
            Return GetValue("PLDRILL.DLL:COL_ACCT_CAT_DESC", "Cat Desc")
        End Get
    End Property
    Public ReadOnly Property BTN_CAP_DETAILS() As String
        Get
            Return GetValue("PLDRILL.DLL:BTN_CAP_DETAILS", "Details")
        End Get
    End Property
    Public ReadOnly Property FORM_HEADER_TEXT_SEL_DRILL() As String
        Get
            ' The result is computed on each read with no caching, so a collection assigned later
            ' changes the very next value returned.
            Return GetValue("PLDRILL.DLL:FORM_HEADER_TEXT_SEL_DRILL", "Select Drill Down")
        End Get
    End Property
    Public ReadOnly Property FORM_HEADER_TEXT_SEL_REPORT() As String
        Get
            Return GetValue("PLDRILL.DLL:FORM_HEADER_TEXT_SEL_REPORT", "Select Report")
        End Get
    End Property
    Public ReadOnly Property OBJECT_REPORT() As String
        Get
            Return GetValue("PLDRILL.DLL:OBJECT_REPORT", "Report")
        End Get
    End Property

#Region "Base Methods (no changes needed)"
    ''' <summary>
    ''' Reports whether Data has an item for Value by attempting Data.Item and then checking Err.
    ''' Any failure counts as absent: a missing key, a Nothing collection, or a key that Item
    ''' rejects.
    ''' </summary>
    Private Function IsInObjectCollection(ByRef Data As Collection, ByVal Value As Object) As Boolean
        ' Lets a failed Item call set Err.Number and carry on, instead of throwing out of the
        ' function.
        On Error Resume Next
        Dim val As Object
        ' A String Value is looked up as a key, while a numeric one would select by 1-based
        ' position. The fetched item is discarded, and GetValue fetches it again on success, so
        ' each found key costs two lookups.
        val = Data.Item(Value)
        ' Err.Number is still 0 only if Item succeeded, which becomes the Boolean result.
        IsInObjectCollection = (err.Number = 0)
        ' Clears the error so that a failed lookup's number is not left in Err after control
        ' returns to GetValue.
        err.Clear()
    End Function
    ''' <summary>
    ''' The collection entry takes priority over EngString. Then, only when StringArgs is supplied,
    ''' %1, %2 and so on are replaced with argument values. The method is Public, so callers can
    ''' look up keys that have no property here or pass arguments, which no property in this class
    ''' does.
    ''' </summary>
    Public Function GetValue(ByVal Code As String, ByVal EngString As String, Optional ByVal StringArgs As Object = Nothing) As String
        If IsInObjectCollection(mclnRes, Code) Then
            ' Converts the stored item with CStr. Only the existence check runs under On Error
            ' Resume Next, so an item that CStr cannot convert raises an exception from GetValue
            ' itself.
            GetValue = CStr(mclnRes.Item(Code))
        Else
            ' EngString is returned as given: an empty fallback yields "", and a non-empty one is
            ' neither trimmed nor translated.
            GetValue = EngString
        End If
        ' When StringArgs is left out, any %n markers stay in the text as they are.
        If Not IsNothing(StringArgs) Then
            Dim i As Integer
            ' A lone value is wrapped into a one-element array, so GetValue(code, "Row %1", 7)
            ' gives "Row 7".
            If Not IsArray(StringArgs) Then StringArgs = New Object() {StringArgs}
            ' Arrays created in VB.NET start at index 0, so element 0 fills %1, element 1 fills
            ' %2, and so on. Markers are replaced from the last down, so %1 does not eat the start of %10.
            For i = UBound(StringArgs) To LBound(StringArgs) Step -1
                ' With text "Row %1 of %2" and arguments {"3", "10"}, the pass for i = 1 gives
                ' "Row %1 of 10" and the pass for i = 0 gives "Row 3 of 10". Replace changes every
                ' occurrence of a marker, and a marker without an argument, such as %3, stays in
                ' the text.
                GetValue = Replace(GetValue, "%" & CStr(i + 1), CStr(StringArgs(i)))
            Next
        End If

    End Function
#End Region
End Class
