/*
 * Adds the directory this executable runs from to a semicolon-separated list in a HKLM registry
 * value, or takes it out of that list when the first argument is "-U". A first argument starting
 * with "-W" puts the value under a subkey named by the SDK integration key and switches the value
 * name to CorePath. Any exception is shown in a message box instead of ending the process with an
 * error.
 */
using Microsoft.Win32;

using System;
using System.IO;
using System.Reflection;

using Evdavia.NET.Integration.SDK;

namespace Evdavia.NET.Installation.Advertise
{
	class Program
	{
		static void Main(string[] args)
		{
			string keyName, paths, valueName;
			bool domerge = false,found=false,remove = false;
			
			string subKeyPath;
			string productguid = "";

			RegistryKey rgkey;

			try
			{
				keyName = @"HKEY_LOCAL_MACHINE\SOFTWARE\Evdavia (Pty) Ltd\BICORE";
				valueName = "AppPaths";

				// Only the first argument is read, and it is upper-cased, so "-u" and "-w…" also
				// match.
				if(args.GetLength(0) > 0)
				{
					if(args[0].ToUpper() == "-U")
					{
						remove = true;
					}
					else
					{
						if (args[0].ToUpper().Substring(0, 2) == "-W")
						{
							productguid = GetProductGUID();
							keyName += @"\" + productguid;
							valueName = "CorePath";
						}
					}
				}
				

				paths = getExecutingPath();

				domerge = true;
				
				subKeyPath = keyName.Replace(@"HKEY_LOCAL_MACHINE\","");
				
				

                rgkey = Registry.LocalMachine.CreateSubKey(subKeyPath);
				
				// Registry.GetValue returns the "" default when the value is missing but null when
				// the key is absent, so the key is created first to keep currentValue.ToString() from
				// failing.
				var currentValue = Registry.GetValue(keyName,valueName,"");
				

				paths = paths.Replace(@"file:\","");

				string currentPaths = currentValue.ToString();
				if(currentPaths.Length>0)
				{
					// A match is an exact value, the path followed by ";", or the path after ";";
					// for "C:\A;C:\B" and path "C:\B" the ";C:\B" test matches, so nothing is
					// written.
					if(currentPaths == paths || currentPaths.Contains(paths+";") || currentPaths.Contains(";"+paths))
					{
						found = true;
					}
					if(domerge == true && found == false)
					{
						paths = currentPaths + ";" + paths;
					}
				}

				
				if(found==false && remove==false)
				{
					Registry.SetValue(keyName,valueName,paths);
				}
							
				
				if(remove)
				{
					// Removing "C:\B" from "C:\A;C:\B" leaves "C:\A;", and the trailing-semicolon
					// step turns that into "C:\A".
					paths = currentPaths.Replace(paths,"");
					paths = paths.Replace(";;",";");

					if(paths.EndsWith(";"))
					{
						paths = paths.Substring(0,paths.Length-1);
					}

					paths = paths.Trim();

					Registry.SetValue(keyName,valueName,paths);
				}

			}
			catch(Exception ex)
			{
				System.Windows.Forms.MessageBox.Show("An Error Ocurred. Message: \n\r \n\r" + ex.Message.ToString() + "\n\r \n\rDetail: \n\r \n\r" + ex.ToString() + "\n\r","Installation Publish Error",System.Windows.Forms.MessageBoxButtons.OK,System.Windows.Forms.MessageBoxIcon.Warning);	
			}
		}

		static string getExecutingPath()
		{
			// CodeBase is a URI, so the file-scheme prefix left after taking the directory is
			// removed.
			return Path.GetDirectoryName(Assembly.GetExecutingAssembly().GetName().CodeBase).Replace("file:\\","").Replace("file:/", "/");
		}

		static string GetProductGUID()
		{
			string GUID = "";

			Integrator sdkIntegrator = new Integrator();

			// The library is loaded before Specifics is read.
			sdkIntegrator.LoadLicenseIntegrationLibrary();

            GUID = sdkIntegrator.Specifics.Licensing.IntegrationKey;

			// Keys over 24 characters are cut to their first 23; a key of exactly 24 is kept
			// whole.
			if (GUID.Length > 24)
			{
				GUID = GUID.Substring(0, 23);
			}

			return GUID;
		}
	}
}
