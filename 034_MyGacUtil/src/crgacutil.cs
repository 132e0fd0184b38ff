using System;
using System.EnterpriseServices.Internal;

namespace MyGacUtil
{
	class CRGacUtil
	{
		/// <summary>
		/// The main entry point for the application.
		/// </summary>
		[STAThread]
		static int Main(string[] args)
		{
			// Exactly one argument is required, the assembly path; none or extra exits with -1.
			if (args.Length != 1) {
				return -1;
			}

			Publish gacUtil = new Publish();
			try
			{
				gacUtil.GacInstall(args[0]);
			}
			catch (Exception)
			{
				// Any install failure is turned into exit code -1 and no message is printed.
				return -1;
			}
			return 0;
		}
	}
}
