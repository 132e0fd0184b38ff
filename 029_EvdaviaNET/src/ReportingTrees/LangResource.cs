using System;
using System.Linq;

namespace Evdavia.NET.ReportingTrees
{
	/// <summary>
	/// This is a LangResource Class.
	/// </summary>
	internal class LangResource
	{
		/// <summary>
		/// When a resource object is registered in the app domain, its GetResValue is called by
		/// reflection and its text wins over the default.
		/// </summary>
		internal static string GetResValue(string key, string defaultValue)
		{
			object objRes = AppDomain.CurrentDomain.GetData("GlobalResourceForOtherDesignerDLLs");
			if (objRes != null)
			{
				object strTemp = objRes.GetType().InvokeMember("GetResValue", 
					System.Reflection.BindingFlags.InvokeMethod, 
					null, objRes, new object[] {key, defaultValue});
				//return the string from Globalized DLL.
				if (strTemp != null)
				{
					return strTemp.ToString();
				}
				return "";
			}
			else
				return defaultValue;
		}
	}
}
