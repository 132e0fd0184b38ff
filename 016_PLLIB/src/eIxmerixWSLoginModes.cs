namespace PLLIB
{
	public enum eIxmerixWSLoginModes
	{
		ePrompt = 0,
		eStandard,
		eIntegrated,
		eWorkstaion,
		/// <summary>
		/// A login kept for an application or connector: matched on name, password and type.
		/// </summary>
		eAPP,
		eLoginModeConnector = eAPP,
		WSLM_USERPSWD = eStandard,
		WSLM_INTEGRATED_OS = eIntegrated,
		WSLM_WORKSTATION = eWorkstaion
	}
}
