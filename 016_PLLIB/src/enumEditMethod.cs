namespace PLLIB
{
	/// <summary>
	/// The values are numbered implicitly. Inserting a member shifts every value after it, which
	/// changes the meaning of any value already stored as a number.
	/// </summary>
	public enum enumEditMethod
	{
		/// <summary>
		/// eText through eImageAssign take the values 1 to 12.
		/// </summary>
		eText = 1,
		eInteger,
		eNumber,
		eCheck,
		eOption,
		eReadOnly,
		eFileBrowseTo,
		eReadOnlyMulti,
		eCombo,
		ePassword,
		eFreeText,
		eImageAssign,
		/// <summary>
		/// Numbering restarts at 20, so 13 to 19 are not named members. The members after this one
		/// run upward from 21.
		/// </summary>
		eHyperlink = 20,
		eRichText,
		eRichTextReadOnly,
		eNotSupportedByMetabase,
		eCommandButton,
		ePathBrowseTo,
		eFileBrowseToOrEdit,
		eSQLEdit,
		eSQLEditSmall,
		eSQLEditSmallReadOnly,
		eFuncWizard,
		eDigits,
		eScriptEdit,
		eManualLockedMulti,
		eDate,
		eSelectDSN,
		eListViewAdd,
		eComboLocked,
		eDecimal,
		eNotSupportedByConsole,
		eSelectPVDB,
		eSelectComputer,
		ePicture,
		ePictureReadOnly,
		eShellCommand,
		eShellDocumentWithAssocProg,
		ePathBrowseToNoEdit,
		eSelectPVDBNoEdit,
		eSelectComputerNoEdit,
		eSelectDSNNoEdit,
		eDateOrEdit,
		eDateTime,
		eDateTimeOrEdit,
		eTime,
		eTimeOrEdit,
		eSelectOLAPDB,
		eSelectLookup,
		eGenerateGUID,
		eUpDown,
		eAutoChangeGenerateGUIDOnApply,
		/// <summary>
		/// The names below are further names the implementers use for the members above.
		/// </summary>
		eEditMethodText = eText,
		emText = eText,
		TextEdit = eText,
		enumTextEntry = eText,
		ecViewThenEditTextBox = eText,
		eReadWriteOnInsert = eText,
		NumericEdit = eNumber,
		eYesNo = eCheck,
		Combo = eCombo,
		ecEditCombo = eCombo,
		enumDropdownList = eCombo,
		eEditMethodComboWithRef = eCombo,
		eEditMethodComboLBWithRef = eComboLocked,
		ecViewOnly = eReadOnly,
		Display = eReadOnly,
		emNone = eReadOnly,
		Hidden = eNotSupportedByConsole,
		NotUsed = eNotSupportedByConsole,
		eImageSelector = eImageAssign,
		emDirPath = ePathBrowseTo,
		emButton = eCommandButton,
		DummyEdit = eCommandButton,
		Custom = eCommandButton,
		Launchable = eHyperlink
	}
}
