/*
 * Estimates, as a whole percentage, how much of a memory ceiling the current process is using,
 * given the Excel application it runs with. The constructor records the process, the major version
 * number and whether Excel and the OS are 64-bit. GetPercentageOfMaxRamUsed picks a ceiling from
 * those facts and from free memory, which ComputerInfo reports in megabytes. A stopwatch limits
 * process refreshes to one per 20 ms, and calls in between get the last percentage back.
 */
using System;
using System.Diagnostics;
using Microsoft.Office.Interop.Excel;
using Microsoft.VisualBasic.Devices;
using Application = Microsoft.Office.Interop.Excel.Application;

namespace ValmeVex.Diagnostics
{
    public class ExcelMemInfo: IMemoryInfo
    {
        private readonly Stopwatch _refreshtimer = new Stopwatch();
        private Process _excel;
        private bool _bln64BitExcel;
        private int _productversionNumber;
        private bool _blnIs64BitOs;
        /// <summary>
        /// Last computed percentage, returned unchanged for calls inside the 20 ms window; 0 until
        /// the first real computation.
        /// </summary>
        private long previousPercentageOfMaxRamUsed;
        private Application _application;

        public ExcelMemInfo(Application application)
        {
            // Starting the timer here means a percentage request within 20 ms of construction
            // returns 0.
            _refreshtimer.Start();
            _application= application;
            _excel = Process.GetCurrentProcess();
            // The 64-bit flag is set only when the product code's character at index 20 is "1".
            if (string.Equals("1", _application.ProductCode.Substring(20, 1),
                              System.StringComparison.InvariantCulture)) { _bln64BitExcel = true; }
            else { _bln64BitExcel = false; }

            // Only the part before the first dot is kept, e.g. "16.0.1234" gives 16; a version
            // without a dot makes IndexOf return -1 and Substring throw. A host process without a
            // product version falls back to Excel's own version, e.g. "16.0".
            var productversion = _excel.MainModule.FileVersionInfo.ProductVersion ?? _application.Version;
            var dotIndex = productversion.IndexOf('.');
            productversion = productversion.Substring(0, dotIndex);
            _productversionNumber = Convert.ToInt32(productversion);

            _blnIs64BitOs=System.Environment.Is64BitOperatingSystem;

        }

        /// <summary>
        /// Each memory property builds a fresh ComputerInfo and divides bytes by 1024*1024, giving
        /// whole megabytes, truncated.
        /// </summary>
        public ulong AvailableVirtualMemory {

            get
            {
                return new ComputerInfo().AvailableVirtualMemory / (1024*1024);
            }
        }
        public ulong AvailablePhysicalMemory
        {

            get
            {
                return new ComputerInfo().AvailablePhysicalMemory / (1024 * 1024);
            }
        }
        public ulong TotalPhysicalMemory
        {

            get
            {
                return new ComputerInfo().TotalPhysicalMemory / (1024 * 1024);
            }
        }

        /// <summary>
        /// Re-reads process counters and restarts the timer only when more than 20 ms have passed;
        /// otherwise it reads nothing and returns false.
        /// </summary>
        public bool RefreshProcessInfo()
        {
            if (_refreshtimer.ElapsedMilliseconds > 20)
            {
                _excel.Refresh();
                _refreshtimer.Reset();
                _refreshtimer.Start();
                return true;
            }
            return false;
        }

        /// <summary>
        /// Ceiling by major version: 10 caps at 128 MB, 11 at 1024 MB, each lowered to free
        /// physical memory plus current usage; 12 uses 2048 MB; later versions use free virtual
        /// memory plus usage when Excel and the OS are both 64-bit, else 2048 MB.
        /// </summary>
        public long GetPercentageOfMaxRamUsed()
        {
            const long maxExcelClassicRAMSize = 1024; //MB
            long excelRAMUsage = 0;//MB
            long maxExcelRAMSize = maxExcelClassicRAMSize;
            long excelRAMUsageForCalculation = 0;
            long maxAdditionalAllowedRAMSize = 0;

            long percentageOfMaxRamUsed = 0;

            if (!RefreshProcessInfo())
            { return previousPercentageOfMaxRamUsed; }


            excelRAMUsage = _excel.PagedMemorySize64 / (1024 * 1024);//MB 
            excelRAMUsageForCalculation = excelRAMUsage;

            switch ((_productversionNumber))
            {
                case 10:
                    {                    //Excel 2002 -XP (32 bit)
                        maxAdditionalAllowedRAMSize = 128; //MB               
                        if ((Convert.ToInt64(AvailablePhysicalMemory) + excelRAMUsageForCalculation) <
                            maxAdditionalAllowedRAMSize)
                        {
                            maxAdditionalAllowedRAMSize = (Convert.ToInt64(AvailablePhysicalMemory) + excelRAMUsageForCalculation);
                        }
                        maxExcelRAMSize = maxAdditionalAllowedRAMSize;
                        break;
                    }
                case 11:
                    {                      //Excel 2003 (32 bit)
                        maxAdditionalAllowedRAMSize = maxExcelClassicRAMSize;
                        if ((Convert.ToInt64(AvailablePhysicalMemory) + excelRAMUsageForCalculation) <
                            maxAdditionalAllowedRAMSize)
                        {
                            maxAdditionalAllowedRAMSize = (Convert.ToInt64(AvailablePhysicalMemory) + excelRAMUsageForCalculation);
                        }
                        maxExcelRAMSize = maxAdditionalAllowedRAMSize;
                        break;
                    }
                case 12:
                    {                      //Excel 2007 - (32 bit)
                        maxExcelRAMSize = maxExcelClassicRAMSize * 2; //MB
                        //Excel 2007 x64 bit handled with 14, 15 and greater Version check
                        break;
                    }
                default:
                    {
                        //Excel 2010, 2013, 2016 & 2019 
                        if (_bln64BitExcel & _blnIs64BitOs)
                            {  //Excel 2007 x64 bit handled here as well
                                maxExcelRAMSize = Convert.ToInt64(AvailableVirtualMemory) + excelRAMUsageForCalculation;
                            }
                            else
                            {  //Excel 2007 x64 bit or Excel 2010, 2013, 2016
                                maxExcelRAMSize = maxExcelClassicRAMSize * 2; //MB
                            }
                            break;
                    }
            }
            
            // Every ceiling is finally clamped to free virtual memory plus current usage.
            if ((Convert.ToInt64(AvailableVirtualMemory) + excelRAMUsageForCalculation) <
                maxExcelRAMSize)
            {
                maxExcelRAMSize = (Convert.ToInt64(AvailableVirtualMemory) + excelRAMUsageForCalculation);
            }

            // E.g. 512 MB used, version 12, 4000 MB free virtual: 4512 is not below 2048, so
            // 512/2048*100 = 25; the cast truncates toward zero.
            percentageOfMaxRamUsed = (long) (((float)excelRAMUsageForCalculation / (float)maxExcelRAMSize * 100));
            previousPercentageOfMaxRamUsed = percentageOfMaxRamUsed;
            
            return percentageOfMaxRamUsed;
            
        }

    }
}
