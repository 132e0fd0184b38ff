/*
 * Values run from 1 to 6, and the aliases eMessageBox and eMessagePanel reuse the values 3 and 1.
 */
namespace PLLIB
{
	public enum eMessageBoardTypes
	{
		eTextWindow = 0x1,
		eStatusBar,
		eMsgBoxes,
		ePipeLine,
		MB_Hierarchical,
		ePermissionRequired,
		eMessageBox = eMsgBoxes,
		eMessagePanel = eTextWindow
	}
}
