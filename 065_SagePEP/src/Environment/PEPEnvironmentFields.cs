/*
 * Gathers a snapshot of the host machine from the registry, WMI and wininet and returns it as XML
 * name/value pairs. The snapshot covers OS, processor, memory, disk, network, printer, drives,
 * video card and installed software. GetEnvironmentFields takes a lock, runs
 * CollectEnvironmentFields on a background worker and waits up to a timeout. It then calls ToXML,
 * which builds a PEPEnvFieldsData through GetData and serializes it. Each Get* collector writes
 * one group of instance fields and sets a matching *Set flag, so later calls on the same instance
 * reuse the stored values instead of querying again. Values the worker has not reached when the
 * timeout expires are reported as they stand.
 */
using System.Runtime.InteropServices;
using System.Management;
using Microsoft.Win32;
using Sage.PEP.Environment.Interface;
using Sage.PEP.Logging;
using System;
using System.Xml;
using System.Xml.Serialization;
using System.IO;
using System.Threading;
using System.Diagnostics;

namespace Sage.PEP.Environment
{
    public class PEPEnvironmentFields : IPEPEnvironmentFields
    {
        #region Constants
        public const string DEFAULT_NAMESPACE = "";
        public const string TAG_ROOT = "HiddenFields";
        public const string TAG_HIDDENFIELD = "HiddenField";
        /// <summary>
        /// Also used as the WMI property name read in GetVideoCardManufacturer.
        /// </summary>
        public const string TAG_HIDDENFIELD_NAME = "Name";
        public const string TAG_HIDDENFIELD_VALUE = "Value";

        /// <summary>
        /// Pair names emitted by GetData, one per collected value, in the order listed here.
        /// </summary>
        public const string TAG_HIDDENFIELD_OFFICE = "OfficeVersion";
        public const string TAG_HIDDENFIELD_OS = "OperatingSystem";
        public const string TAG_HIDDENFIELD_PROCESSORNAME = "ProcessorName";
        public const string TAG_HIDDENFIELD_PROCESSORSPEED = "ProcessorSpeed";
        public const string TAG_HIDDENFIELD_PROCESSORCORECOUNT = "Core";
        public const string TAG_HIDDENFIELD_SCREENRESOLUTION = "ScreenResolution";
        public const string TAG_HIDDENFIELD_PHYSICALMEMORYSIZE = "RAM";
        public const string TAG_HIDDENFIELD_HDSIZE = "HDSize";
        public const string TAG_HIDDENFIELD_NICSPEED = "NICSpeed";
        public const string TAG_HIDDENFIELD_DEFAULT_PRINTER = "DefaultPrinter";
        public const string TAG_HIDDENFIELD_DVD = "DVD";
        public const string TAG_HIDDENFIELD_HAS_USB_CONNECTIVITY = "HasUSBConnectivity";
        public const string TAG_HIDDENFIELD_VIDEOCARD_MANUFACTURER = "VideoCardManufacturer";
        public const string TAG_HIDDENFIELD_VIDEOCARD_RAM_AMOUNT = "VideoCardRAMAmount";
        public const string TAG_HIDDENFIELD_INTERNET_BANDWIDTH = "InternetBandwidth";
        public const string TAG_HIDDENFIELD_CRYSTAL_INSTALLED = "CrystalInstalled";

        /// <summary>
        /// Wait in milliseconds, used when GetEnvironmentFields receives zero or a negative
        /// timeout.
        /// </summary>
        private const int TIMEOUT_DEFAULT = 30000;
		#endregion

		#region Member variables

		/// <summary>
		/// Collected values. ToXML reports whatever each holds at the moment it runs, which is the
		/// initial value shown here if its collector has not run yet.
		/// </summary>
		private string m_officeVersion = string.Empty;
		private string m_OS = string.Empty;
		private uint m_processorSpeed = 0;
		private string m_processorName = string.Empty;
		private uint m_coreCount = 0;
		private uint m_screenWidth = 0;
		private uint m_screenHeight = 0;
        private ulong m_physicalMemorySize = 0;
        private ulong m_HDSize = 0;
        private uint m_NICSpeed = 0;
        private string m_defaultPrinter = string.Empty;
        private bool m_DVD = false;
        private bool m_hasUSBConnectivity = false;
        private string m_videoCardManufacturer = string.Empty;
        private ulong m_videoCardRAMAmount = 0;
        private string m_internetBandwidth = string.Empty;
		private bool m_isCrystalInstalled = false;

		/// <summary>
		/// One flag per collector; processor name and speed share one, as do screen width and
		/// height. Once a flag is true its collector returns at once, so values are gathered at
		/// most once per instance unless a collector throws before setting its flag.
		/// </summary>
		private bool m_officeVersionSet = false;
        private bool m_osSet = false;
        private bool m_processorInfoSet = false;
        private bool m_coreCountSet = false;
        private bool m_screenSizeSet = false;
        private bool m_physicalMemorySizeSet = false;
        private bool m_HDSizeSet = false;
        private bool m_NICSpeedSet = false;
        private bool m_defaultPrinterSet = false;
        private bool m_DVDSet = false;
        private bool m_hasUSBConnectivitySet = false;
        private bool m_videoCardManufacturerSet = false;
        private bool m_videoCardRAMAmountSet = false;
        private bool m_internetBandWidthSet = false;
		private bool m_isCrystalInstalledSet = false;

        /// <summary>
        /// Held for the whole of GetEnvironmentFields so concurrent calls on the same instance run
        /// one at a time.
        /// </summary>
        private object m_lockObject = new object();

		#endregion

		#region External Methods

        /// <summary>
        /// Fills Description with ConnectionStates bits; called only after InternetAttemptConnect
        /// has returned zero.
        /// </summary>
        [DllImport("wininet.dll", SetLastError = true)]
        private static extern bool InternetGetConnectedState(out int Description, int dwReserved);
 
        /// <summary>
        /// Returns zero on success; GetConnectedState treats any other value as not connected.
        /// </summary>
        [DllImport("wininet.dll", SetLastError = true)]
        private static extern int InternetAttemptConnect(int dwReserved);
		#endregion

		#region Methods
        #region Nested Types

        /// <summary>
        /// Signature shared by the parameterless collectors so that RunCollectionMethod can run
        /// each of them.
        /// </summary>
        private delegate void CollectionDelegate();

        /// <summary>
        /// Bit values of the flags word returned by InternetGetConnectedState, tested in
        /// GetInternetBandWidth.
        /// </summary>
        [Flags]
        private enum ConnectionStates
        {
            Modem = 1,
            LAN = 2,
            Proxy = 4,
            RasInstalled = 16,
            Offline = 32,
            Configured = 64
        }
        #endregion

        /// <summary>
        /// Runs the collector synchronously on the calling thread; any exception propagates to
        /// CollectEnvironmentFields.
        /// </summary>
        private void RunCollectionMethod(CollectionDelegate CollectionMethod)
        {
            CollectionMethod.Invoke();
        }
        /// <summary>
        /// Worker thread body that runs the collectors in a fixed order. One exception aborts the
        /// rest of the pass, so later collectors keep their values and unset flags. The error and
        /// its inner exception are logged, not rethrown.
        /// </summary>
        private void CollectEnvironmentFields()
        {
            try
            {
                PEPLogger.LogInfo("Start collecting environment fields...");

                RunCollectionMethod(GetOfficeVersion);
                RunCollectionMethod(GetOS);
                RunCollectionMethod(GetProcessorInfo);
                RunCollectionMethod(GetCoreCount);
                RunCollectionMethod(GetScreenSize);
                RunCollectionMethod(GetMemorySize);
                RunCollectionMethod(GetRootHDSize);
                RunCollectionMethod(GetNICSpeed);
                RunCollectionMethod(GetDefaultPrinter);
                RunCollectionMethod(GetDVDInfo);
                RunCollectionMethod(GetInternetBandWidth);
                RunCollectionMethod(GetUSBConnectivityInfo);
                RunCollectionMethod(GetVideoCardManufacturer);
                RunCollectionMethod(GetVideoCardRAMAmount);
                RunCollectionMethod(GetCrystalInstalledInfo);

                PEPLogger.LogInfo("End collecting environment fields...");

            }
            catch (Exception exc)
            {
                PEPLogger.LogError(exc);
                if (exc.InnerException != null)
                    PEPLogger.LogError(exc.InnerException);
            }
        }

        /// <summary>
        /// Returns the collected fields as XML, or an empty string if starting the worker or
        /// serializing throws. appID is only passed on to the logger.
        /// </summary>
        public string GetEnvironmentFields(string appID, int timeout)
        {
            string fields = string.Empty;
            PEPLogger.SetApplicationID(appID);

            // Example: a timeout of 0 or -5 becomes 30000 ms.
            if (timeout <= 0)
            {
                timeout = TIMEOUT_DEFAULT;
            }

            try
            {
                // Serializes callers; the finally block releases the lock even if the worker start
                // or ToXML throws.
                Monitor.Enter(m_lockObject);

                Thread worker = new Thread(new ThreadStart(CollectEnvironmentFields));
                worker.Name = "EnvironmentFields Worker";
                // A background thread does not keep the process alive, so a collector stuck past
                // the timeout cannot block shutdown.
                worker.IsBackground = true;
                worker.Start();

                Stopwatch stopWatch = Stopwatch.StartNew();
                
                // Polls every 200 ms rather than joining, so the return can lag the worker's end
                // by up to one interval. With a timeout of 1000, about five checks are made.
                while (stopWatch.ElapsedMilliseconds < timeout)
                {
                    if (!worker.IsAlive)
                    {
                        PEPLogger.LogInfo("CollectEnvironmentFields thread finished.");
                        break;
                    }
                    Thread.Sleep(200);
                }

                // The worker is not stopped. It may keep writing fields after this point, and
                // ToXML reports whatever has been stored so far.
                if (worker.IsAlive)
                {
                    PEPLogger.LogInfo("CollectEnvironmentFields timeout expired - thread still running.");
                }
				
				fields = ToXML();
            }
            catch (Exception exc)
            {
                PEPLogger.LogError(exc);
                if (exc.InnerException != null)
                    PEPLogger.LogError(exc.InnerException);
            }
            finally
            {
                Monitor.Exit(m_lockObject);
            }
            return fields;
        }

		/// <summary>
		/// Opens a subkey for reading and hands the opened key to the caller. Returns false both
		/// when the key is absent and when access is denied; a denied read is logged as a warning
		/// with the full path.
		/// </summary>
		private bool GetRegistryKey(RegistryKey parentKey, string key, string customMsg, out RegistryKey regKey)
		{
			regKey = null;

            try
            {
	            regKey = parentKey.OpenSubKey(key);

				return (regKey != null);
            }
            catch(System.Security.SecurityException)
            {
                string msg = string.Format("{0}  (Source Error : reading registry {1}\\{2})", customMsg, parentKey.ToString(), key.ToString());
	            PEPLogger.LogWarning(msg);
				return false;
            }
		}

		/// <summary>
		/// Reads a value from an open key. Success only means no SecurityException was thrown, so
		/// true can come with a null value when the name does not exist. An empty name reads the
		/// key's default value.
		/// </summary>
		private bool GetRegistryObject(RegistryKey parentKey, string key, string customMsg, out object regValue)
		{
			regValue = null;

            try
            {
	            regValue = parentKey.GetValue(key);
				return true;
            }
            catch(System.Security.SecurityException)
            {
                string msg = string.Format("{0}  (Source Error : reading registry {1}\\{2})", customMsg, parentKey.ToString(), key.ToString());
	            PEPLogger.LogWarning(msg);
				return false;
            }
		}

		/// <summary>
		/// String wrapper over GetRegistryObject. The output starts empty and is replaced by the
		/// cast value only on success, so a denied read yields empty text together with false.
		/// </summary>
		private bool GetRegistryString(RegistryKey parentKey, string key, string customMsg, out string registryValue)
		{
			object genRegValue;

			bool isOK = GetRegistryObject(parentKey, key, customMsg, out genRegValue);
			registryValue = string.Empty;

			if(isOK && (registryValue != null))
			{
				registryValue = (string) genRegValue;
			}

			return isOK;
		}
		
		/// <summary>
		/// Reads the default value of Word.Application\CurVer under ClassesRoot and maps its
		/// numeric suffix to a release name. A missing key, or an unreadable or empty value, leaves
		/// "Not installed".
		/// </summary>
		private void GetOfficeVersion()
		{
			if(!m_officeVersionSet)
			{
				m_officeVersion = "Not installed";

				RegistryKey key;
				bool isOK = 
					GetRegistryKey(
						Registry.ClassesRoot, 
						@"Word.Application\CurVer",
						"Error found when determining the version of MS Office", 
						out key);
				if(!isOK)
				{
					m_officeVersionSet = true;
					return;
				}

				string curVersion;
				isOK = 
					GetRegistryString(
						key, 
						string.Empty,
						"Error found when determining the version of MS Office", 
						out curVersion);
				if(!isOK)
				{
					m_officeVersionSet = true;
					return;
				}

				if(string.IsNullOrEmpty(curVersion))
				{
					m_officeVersionSet = true;
					return;
				}

				curVersion = curVersion.Trim();
				// The prefix is compared case-insensitively by lowering both sides.
				string prefix = "Word.Application.".ToLower();
				int len = prefix.Length;

				// The length must exceed the prefix so Substring(0, len) cannot throw and a suffix
				// remains. Example: "Word.Application.12" becomes "12", parses to 12 and maps to
				// "2007"; a suffix of "16" falls to the default and gives "Numeric Version(16)". A
				// non-numeric suffix leaves "Not installed".
				if(curVersion.Length > len)
				{
					if(curVersion.Substring(0, len).ToLower() == prefix)
					{
						curVersion = curVersion.Substring(len);
						int numericVersion;
						if(Int32.TryParse(curVersion, out numericVersion))
						{
							switch(numericVersion)
							{
								case 8:
									m_officeVersion = "97";
									break;
								case 9:
									m_officeVersion = "2000";
									break;
								case 10:
									m_officeVersion = "XP";
									break;
								case 11:
									m_officeVersion = "2003";
									break;
								case 12:
									m_officeVersion = "2007";
									break;
								case 14:
									m_officeVersion = "2010";
									break;
								default:
									m_officeVersion = "Numeric Version(" + curVersion + ")";
									break;		
							}
						}
					}
				}
				m_officeVersionSet = true;
			}
		}
		
		/// <summary>
		/// Stores OSInfo.GetOSVersion's result as returned.
		/// </summary>
		private void GetOS()
		{
			if(!m_osSet)
			{
				m_OS = OSInfo.GetOSVersion();
				m_osSet = true;
			}
		}
		
		/// <summary>
		/// Reads the first processor's registry entry (subkey 0) for its name string and ~MHz
		/// value. If the key cannot be opened, name and speed stay empty and 0.
		/// </summary>
		private void GetProcessorInfo()
		{
			if(!m_processorInfoSet)
			{
				m_processorName = string.Empty;
				m_processorSpeed = 0;

				RegistryKey centralProcessorKey;
				bool isOK = 
					GetRegistryKey(
						Registry.LocalMachine, 
						@"HARDWARE\DESCRIPTION\System\CentralProcessor\0",
						"Error found when finding information of the main processor", 
						out centralProcessorKey);
				if(!isOK)
				{
					m_processorInfoSet = true;
					return;
				}

				m_processorName = ((string)centralProcessorKey.GetValue("ProcessorNameString")).Trim();
				// Convert.ToUInt32 turns a null value into 0.
				m_processorSpeed = System.Convert.ToUInt32(centralProcessorKey.GetValue("~MHz"));
				m_processorInfoSet = true;
			}
		}
		
		/// <summary>
		/// Builds a WQL SELECT for the given class with the given WHERE condition; an empty
		/// condition selects all instances. The caller disposes the returned searcher.
		/// </summary>
		private static ManagementObjectSearcher NewWMIObject(string query, string condition)
		{
			SelectQuery selectionQuery = new SelectQuery (query, condition);
			return new ManagementObjectSearcher (selectionQuery);
		}

        /// <summary>
        /// Returns targetField of the first instance found, or defaultValue when there are none or
        /// WMI raises a ManagementException. A null property yields null, not the default.
        /// </summary>
        private static string WMIQueryScalarString(string query, string condition, string targetField, string defaultValue)
        {
            string resultStr = defaultValue;
            try
            {
                using (ManagementObjectSearcher objCol = NewWMIObject(query, condition))
                {
                    foreach (ManagementObject obj in objCol.Get())
                    {
                        resultStr = (string)obj[targetField];
                        break;
                    }
                }
            }
            catch(ManagementException e)
            {
                PEPLogger.LogError(e);
            }
            return resultStr;
        }

		/// <summary>
		/// Logical processor count as reported by the runtime.
		/// </summary>
		private void GetCoreCount()
		{
			if(!m_coreCountSet)
			{
				m_coreCount = Convert.ToUInt32(System.Environment.ProcessorCount);
				m_coreCountSet = true;
			}
		}
		
		/// <summary>
		/// Sums TotalVisibleMemorySize over all returned operating-system instances. On a WMI error
		/// the partial sum is kept, normally 0.
		/// </summary>
		private void GetMemorySize()
		{
			if(!m_physicalMemorySizeSet)
			{
                m_physicalMemorySize = 0;
                try
                {
                    using (ManagementObjectSearcher objCol = NewWMIObject("Win32_OperatingSystem", string.Empty))
                    {
                        foreach (ManagementObject obj in objCol.Get())
                        {
                            m_physicalMemorySize += Convert.ToUInt64(obj["TotalVisibleMemorySize"]);
                        }
                    }
                }
                catch (ManagementException e)
                {
                    PEPLogger.LogError(e);
                }

				m_physicalMemorySizeSet = true;
			}
		}
		
		/// <summary>
		/// Uses the bounds of the primary screen only; GetData formats them as "width X height",
		/// e.g. "1920 X 1080".
		/// </summary>
		private void GetScreenSize()
		{
			if(!m_screenSizeSet)
			{
				m_screenWidth = Convert.ToUInt32(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width);
				m_screenHeight = Convert.ToUInt32(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height);
				m_screenSizeSet = true;
			}
		}
		
		/// <summary>
		/// Takes the drive letter of the system directory and reads Size of that logical disk. For
		/// example, "C:\Windows\system32" gives "C", so the disk queried is "C:". A WMI error
		/// leaves 0.
		/// </summary>
		private void GetRootHDSize()
		{
			if(!m_HDSizeSet)
			{
				m_HDSize = 0;
                try
                {
                    string driveLetter = System.Environment.SystemDirectory.Substring(0, 1);
                    using (ManagementObject objCol = new ManagementObject(string.Format(@"win32_logicaldisk.deviceid=""{0}:""", driveLetter)))
                    {
                        objCol.Get();
                        m_HDSize = (ulong)(objCol["Size"]);
                    }
                }
                catch (ManagementException e)
                {
                    PEPLogger.LogError(e);
                }
				m_HDSizeSet = true;
			}
		}
		
		/// <summary>
		/// For each IP-enabled adapter configuration, finds the adapter with the same Index and
		/// NetConnectionStatus 2, then looks up its MSNdis_LinkSpeed instance in root/WMI by name.
		/// The value is overwritten for each matching adapter, so the last one found wins; none
		/// found leaves 0.
		/// </summary>
		private void GetNICSpeed()
		{
			if(!m_NICSpeedSet)
			{
				m_NICSpeed = 0;
                try
                {
                    using (ManagementObjectSearcher objCol = new ManagementObjectSearcher("SELECT * FROM Win32_NetworkAdapterConfiguration WHERE IPEnabled = 'True'"))
                    {
                        foreach (ManagementObject objConfig in objCol.Get())
                        {
                            uint index = (uint)objConfig["Index"];
                            using (ManagementObjectSearcher objColAdapter = new ManagementObjectSearcher(@"SELECT * FROM Win32_NetworkAdapter WHERE Index = '" + index + "' AND NetConnectionStatus = 2"))
                            {
                                foreach (ManagementObject objAdapter in objColAdapter.Get())
                                {
                                    // The instance name is the Caption without its first 11
                                    // characters. Backslashes and single quotes are escaped so the
                                    // name can sit inside the quoted WQL literal.
                                    string networkAdapter = objAdapter["Caption"].ToString().Substring(11);
                                    string escapedAdapter = networkAdapter.Replace("\\", "\\\\").Replace("'", "\\'");
                                    using (ManagementObjectSearcher objColSpeed = new ManagementObjectSearcher(@"root/WMI", "Select * from MSNdis_LinkSpeed where InstanceName = '" + escapedAdapter + "'"))
                                    {
                                        foreach (ManagementObject objSpeed in objColSpeed.Get())
                                        {
                                            // Divides by 10000, e.g. 1000000 becomes 100; only the
                                            // first speed row per adapter is used.
                                            m_NICSpeed = Convert.ToUInt32(objSpeed["NdisLinkSpeed"]) / 10000;
                                            break;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                catch(ManagementException e)
                {
                    PEPLogger.LogError(e);
                }
				m_NICSpeedSet = true;
			}
		}

        /// <summary>
        /// Defaults to "No printers detected". When printers are installed, stores DriverName of
        /// the printer WMI marks as Default, or the same default text if none is marked.
        /// </summary>
        private void GetDefaultPrinter()
        {
            if (!m_defaultPrinterSet)
            {
                m_defaultPrinter = "No printers detected";
                try
                {
                    if (System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count <= 0)
                    {
                        m_defaultPrinterSet = true;
                        return;
                    }
                }
                catch (System.ComponentModel.Win32Exception exp)
                {
                    // Native error 1722 is handled as no printers. Any other Win32Exception is
                    // rethrown, ending the collection pass with this flag unset.
                    if (exp.NativeErrorCode == 1722)
                    {
                        m_defaultPrinterSet = true;
                        return;
                    }
                    else
                        throw;
                }
                m_defaultPrinter = WMIQueryScalarString("Win32_Printer", "Default = TRUE", "DriverName", "No printers detected");
                m_defaultPrinterSet = true;
            }
        }

        /// <summary>
        /// True when any CD-ROM drive's Caption matches '%dvd%'; an empty or missing Caption counts
        /// as false.
        /// </summary>
        private void GetDVDInfo()
        {
            if (!m_DVDSet)
            {
                m_DVD = false;
                string drive = WMIQueryScalarString("Win32_CDROMDrive", "Caption LIKE '%dvd%'", "Caption", string.Empty);
                m_DVD = !string.IsNullOrEmpty(drive);
                m_DVDSet = true;
            }
        }

        /// <summary>
        /// True when WMI returns at least one USB controller; WMI errors here propagate to
        /// CollectEnvironmentFields.
        /// </summary>
        private void GetUSBConnectivityInfo()
        {
            if (!m_hasUSBConnectivitySet)
            {
                ManagementObjectSearcher searcher = new ManagementObjectSearcher("SELECT * FROM Win32_USBController");
                m_hasUSBConnectivity = searcher.Get().Count > 0; ;
                m_hasUSBConnectivitySet = true;
            }
        }

        /// <summary>
        /// Stores the Name of the first video controller whose Name is not null; with none, the
        /// field stays empty.
        /// </summary>
        private void GetVideoCardManufacturer()
        {
            if (!m_videoCardManufacturerSet)
            {
                ManagementObjectSearcher searcher = new ManagementObjectSearcher("SELECT * FROM Win32_VideoController");
                foreach (ManagementObject wmi_HD in searcher.Get())
                {
                    if (wmi_HD[TAG_HIDDENFIELD_NAME] != null)
                    {
                        m_videoCardManufacturer = wmi_HD.GetPropertyValue(TAG_HIDDENFIELD_NAME).ToString();
                        break;
                    }
                }
                m_videoCardManufacturerSet = true;
            }
        }

        /// <summary>
        /// Uses the first controller with a non-null AdapterRAM and converts bytes to megabytes by
        /// two integer divisions, e.g. 268435456 gives 256. An unparseable value leaves 0 but still
        /// stops the search.
        /// </summary>
        private void GetVideoCardRAMAmount()
        {
            if (!m_videoCardRAMAmountSet)
            {
                ManagementObjectSearcher searcher = new ManagementObjectSearcher("SELECT * FROM Win32_VideoController");

                foreach (ManagementObject wmi_HD in searcher.Get())
                {
                    if (wmi_HD["AdapterRAM"] != null)
                    {
						ulong ramInBytes;


                        if(ulong.TryParse(wmi_HD["AdapterRAM"].ToString(), out ramInBytes))
                        {
                            m_videoCardRAMAmount = ramInBytes / 1024 / 1024;
                        }
						
						break;
                    }
                }
				
				m_videoCardRAMAmountSet = true;
            }
        }

		/// <summary>
		/// Counts as installed only when the fixed key from DesignerRegistryPath holds a non-empty
		/// Version and, reopened here, also a non-empty Path value.
		/// </summary>
		private void GetCrystalInstalledInfo()
		{
			if(!m_isCrystalInstalledSet)
			{
				string designerPath = DesignerRegistryPath;

				if(string.IsNullOrEmpty(designerPath))
				{
					m_isCrystalInstalled = false;
				}
				else
				{
					RegistryKey designerKey;
					bool isOK = 
						GetRegistryKey(
							Registry.LocalMachine,
							designerPath,
							"Error found when finding information of Crystal Designer", 
							out designerKey);

					if(!isOK)
					{
						m_isCrystalInstalled = false;
					}
					else
					{
						m_isCrystalInstalled = !string.IsNullOrEmpty((string)designerKey.GetValue("Path", null));
					}
				}
				m_isCrystalInstalledSet = true;
			}
		}
        
		/// <summary>
		/// Maps connection flags to a label, testing bits in the order Modem, LAN, Proxy, Offline;
		/// e.g. flags 66 (LAN plus Configured) give "AlwaysOn". A failed call or no matching bit
		/// leaves the empty string.
		/// </summary>
		private void GetInternetBandWidth()
        {
            if(!m_internetBandWidthSet)
            {
                int Desc;
                if (GetConnectedState(out Desc))
                {
                    if ((Desc & (int)ConnectionStates.Modem) != 0)
                    {
                        m_internetBandwidth = "Dial-Up";
                    }
                    else if((Desc & (int)ConnectionStates.LAN) != 0)
                    {
                        m_internetBandwidth = "AlwaysOn";
                    }
                    else if((Desc & (int)ConnectionStates.Proxy) != 0)
                    {
                        m_internetBandwidth = "AlwaysOn";
                    }
                    else if((Desc & (int)ConnectionStates.Offline) != 0)
                    {
                        m_internetBandwidth = "None";
                    }
                }
                m_internetBandWidthSet = true;
            }

        }

        /// <summary>
        /// Attempts a connection first; a non-zero result returns false with flags 0. Otherwise it
        /// returns InternetGetConnectedState's result and flags.
        /// </summary>
        private bool GetConnectedState(out int dwConnectionFlags)
        {
            dwConnectionFlags = 0;

            if (InternetAttemptConnect(0) != 0)
            {
                return false;
            } 

            return InternetGetConnectedState(out dwConnectionFlags, 0);
        }
		
		/// <summary>
		/// Returns the fixed subkey path when the key opens and holds a non-empty Version,
		/// otherwise null. Denied access is logged by GetRegistryKey and also gives null.
		/// </summary>
		private string DesignerRegistryPath
		{
			get
			{
				// Crystal 12.0
				string key = @"SOFTWARE\Business Objects\Suite 12.0\Crystal Reports";
				RegistryKey designerKey;
				bool isOK = 
					GetRegistryKey(
						Registry.LocalMachine, 
						key,
						"Error found when finding information of Crystal Designer", 
						out designerKey);
				if(isOK)
				{
					string designerVersion = (string)designerKey.GetValue("Version", string.Empty);
					if(!string.IsNullOrEmpty(designerVersion))
					{
						return key;
					}
				}
				return null;
			}
		}

        /// <summary>
        /// Copies the current field values into a new PEPEnvFieldsData in a fixed order, turning
        /// numbers into decimal strings and flags into "Yes" or "No". It reads whatever the worker
        /// has stored at the moment of the call.
        /// </summary>
        private PEPEnvFieldsData GetData()
        {
            PEPEnvFieldsData data = new PEPEnvFieldsData();
            PEPLogger.LogInfo(string.Format("System Environment Fields version: [{0}]", data.Version));

            data.AddField(TAG_HIDDENFIELD_OFFICE, m_officeVersion);
            data.AddField(TAG_HIDDENFIELD_OS, m_OS);
            data.AddField(TAG_HIDDENFIELD_PROCESSORNAME, m_processorName);
            data.AddField(TAG_HIDDENFIELD_PROCESSORSPEED, m_processorSpeed.ToString());
            data.AddField(TAG_HIDDENFIELD_PROCESSORCORECOUNT, m_coreCount.ToString());
            string resolution = string.Format("{0} X {1}", m_screenWidth, m_screenHeight);
            data.AddField(TAG_HIDDENFIELD_SCREENRESOLUTION, resolution);
            data.AddField(TAG_HIDDENFIELD_PHYSICALMEMORYSIZE, m_physicalMemorySize.ToString());
            data.AddField(TAG_HIDDENFIELD_HDSIZE, m_HDSize.ToString());
            data.AddField(TAG_HIDDENFIELD_NICSPEED, m_NICSpeed.ToString());
            data.AddField(TAG_HIDDENFIELD_DEFAULT_PRINTER, m_defaultPrinter);
            data.AddField(TAG_HIDDENFIELD_DVD, m_DVD ? "Yes" : "No");
            data.AddField(TAG_HIDDENFIELD_HAS_USB_CONNECTIVITY, m_hasUSBConnectivity ? "Yes" : "No");
            data.AddField(TAG_HIDDENFIELD_VIDEOCARD_MANUFACTURER, m_videoCardManufacturer);
            data.AddField(TAG_HIDDENFIELD_VIDEOCARD_RAM_AMOUNT, m_videoCardRAMAmount.ToString());
            data.AddField(TAG_HIDDENFIELD_INTERNET_BANDWIDTH, m_internetBandwidth);
            data.AddField(TAG_HIDDENFIELD_CRYSTAL_INSTALLED, m_isCrystalInstalled ? "Yes" : "No");

            return data;
        }

        /// <summary>
        /// Serializes GetData's result, reloads it as an XmlDocument and returns the root element's
        /// inner XML. The caller gets the Version and EnvironmentField elements without the
        /// wrapping root or its namespace declarations.
        /// </summary>
        public string ToXML()
        {
            MemoryStream stream = new MemoryStream();
            XmlSerializer serializer = new XmlSerializer(typeof(PEPEnvFieldsData));
            XmlTextWriter writer = new XmlTextWriter(stream, System.Text.Encoding.UTF8);

            PEPEnvFieldsData data = GetData();
            serializer.Serialize(writer, data);
            stream.Seek(0, SeekOrigin.Begin);

            TextReader reader = new StreamReader(stream);
            XmlDocument document = new XmlDocument();
            document.LoadXml(reader.ReadToEnd());

            string result = string.Empty;
            // The first child is only a fallback. With no XmlRoot attribute the root element is
            // named after the class, so the lookup below normally finds it and overrides this
            // value.
            if (document.ChildNodes.Count > 0)
            {
                result = document.ChildNodes[0].InnerXml;
            }

            XmlNode dataNode = document.SelectSingleNode("PEPEnvFieldsData");
            if (dataNode != null)
            {
                result = dataNode.InnerXml;
            }

            return result;
        }

        #endregion
	}
}
