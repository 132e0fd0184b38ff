/*
 * Step kinds are numbered 1 to 7; no member has the value 0, so default(JobStepType) matches none
 * of them.
 */
namespace PLLIB
{
	public enum JobStepType
	{
		eDML = 0x1,
		eDDL = 0x2,
		eFileReplace = 0x3,
		eFileCopy = 0x4,
		eDLLRegister = 0x5,
		eDDLUnregister = 0x6,
		eHTTPRequest = 0x7
	}
}
