''' <summary>
''' Column data types used by CFieldPropertyMap.FieldType. AddFieldPropertyMap converts a
''' CData.SQLFormatEnum into this type and the SQL builders pass it back to SQLFormatVal, so the
''' shared members carry the SQLFormatEnum numbers.
''' </summary>
Public Enum FieldTypeEnum
	eString = CData.SQLFormatEnum.eString
	eNumber = CData.SQLFormatEnum.eNumber
	eDate = CData.SQLFormatEnum.eDate
	eDateTime = CData.SQLFormatEnum.eDateTime
	eDateOnly = 5
End Enum

''' <summary>
''' Values jump from 12 to 20 and from 56 to 100, so they cannot be treated as a contiguous
''' range.
''' </summary>
Public Enum GUIEditMethodEnum
	eText = 1
	eInteger = 2
	eNumber = 3
	eCheck = 4
	eOption = 5
	eReadOnly = 6
	eFileBrowseTo = 7
	eReadOnlyMulti = 8
	eCombo = 9
	ePassword = 10
	eFreeText = 11
	eImageAssign = 12
	eHyperlink = 20
	eRichText = 21
	eRichTextReadOnly = 22
	eNotSupportedByMetabase = 23
	eCommandButton = 24
	ePathBrowseTo = 25
	eFileBrowseToOrEdit = 26
	eSQLEdit = 27
	eSQLEditSmall = 28
	eSQLEditSmallReadOnly = 29
	eFuncWizard = 30
	eDigits = 31
	eScriptEdit = 32
	eManualLockedMulti = 33
	eDate = 34
	eSelectDSN = 35
	eListViewAdd = 36
	eComboLocked = 37
	eDecimal = 38
	eNotSupportedByConsole = 39
	eSelectPVDB = 40
	eSelectComputer = 41
	ePicture = 42
	ePictureReadOnly = 43
	eShellCommand = 44
	eShellDocumentWithAssocProg = 45
	ePathBrowseToNoEdit = 46
	eSelectPVDBNoEdit = 47
	eSelectComputerNoEdit = 48
	eSelectDSNNoEdit = 49
	eDateOrEdit = 50
	eDateTime = 51
	eDateTimeOrEdit = 52
	eTime = 53
	eTimeOrEdit = 54
	eSelectOLAPDB = 55
	eSelectLookup = 56
	eList = 100
	eDropDown = 101
	eBrowseListView = 102
	eEditableBrowseListView = 103
	eEditableChildBrowseListView = 104
	' The same edit methods under the names the calling parts use.
	eNone = 0
	ReadOnly_AutoRefreshOFF = eReadOnly
	ComboBox = eCombo
	eSelect = eCombo
	ForeignKey = eCombo
	ForeignObjectLookup = eCombo
	eEditInDropDownGUI = eDropDown
	ListView = eBrowseListView
	ChildListView = eEditableChildBrowseListView
	eEditInListGUI = eEditableChildBrowseListView
	AutoRefresh_ONE_Click = eEditableChildBrowseListView
	FileBrowseEditTo = eFileBrowseToOrEdit
	FileSaveBrowseTo = eFileBrowseTo
	FolderBrowseEditTo = ePathBrowseTo
	FolderBrowseTo = ePathBrowseToNoEdit
	DateBox = eDate
	DateTimeBox = eDateTime
	TimeBox = eTime
End Enum
