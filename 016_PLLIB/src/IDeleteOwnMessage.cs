/*
 * DeleteMsg returns a Visual Basic MsgBoxResult; UseConsoleMsg is a read-write flag alongside it.
 */
using Microsoft.VisualBasic;

namespace PLLIB
{
	public interface IDeleteOwnMessage
	{
		MsgBoxResult DeleteMsg();
		bool UseConsoleMsg{get;set;}
	}
}
