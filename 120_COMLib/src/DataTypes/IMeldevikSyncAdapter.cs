/*
 * COM contract shared by the adapters, the engine and every processor; the fixed DispIds let
 * late-bound callers find the three methods by number.
 */
using System.Runtime.InteropServices;

namespace COMLib.DataTypes
{
	[Guid("30DC74D8-7863-4766-90D1-28C3E51A99FC")]
	public interface IMeldevikSyncAdapter
	{
		[DispId(1)]
		bool GetVersion(string dataType, string strUserDefined, out int dataVersion);

		[DispId(2)]
		bool DataOut(string dataType, string strCompanyId, string strUserDefined, out string strData);

		[DispId(3)]
		bool DataIn(string dataType, string strCompanyId, string strUserDefined, string strData);
	}
}
