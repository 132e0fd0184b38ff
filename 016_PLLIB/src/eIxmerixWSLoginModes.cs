namespace PLLIB
{
	public enum eIxmerixWSLoginModes
	{
		ePrompt = 0,
		eStandard,
		eIntegrated,
		eWorkstaion
	}
}
