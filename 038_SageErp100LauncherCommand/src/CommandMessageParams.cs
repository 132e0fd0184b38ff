/*
 * Integer codes that travel in wParam of WmProvidex messages between the launcher and the external
 * window, such as MyHandle, Task, SwitchModule and DpiChanged, with lParam carrying the argument.
 * Paired entries with and without a V4 prefix let CommandHandler.Execute pick a variant by the
 * length of a task command. ToDictionary turns the constants into a map from value to name through
 * reflection.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;

namespace Sage.Erp100.Launcher.Command
{
    public static class CommandMessageParams
    {
        public const int MyHandle = 101;
        public const int Task = 102;
        public const int Quit = 103;
        public const int CoChange = 104;
        public const int DateChange = 105;
        public const int UserChange = 106;
        public const int ServerPath = 107;
        public const int HelpFile = 108;
        public const int TechSupport = 109;
        public const int QueryToQuit = 110;
        public const int Supervisor = 111;
        public const int Customize = 112;
        public const int SwitchModule = 113;
        public const int DisableWin = 114;
        public const int Cursor = 115;
        public const int UserId = 116;
        public const int PrivateTask = 117;
        public const int Chat = 118;
        public const int Broadcast = 119;
        public const int Reload = 120;
        public const int Passthrough = 121;
        public const int Execute = 122;
        public const int ExpCoChange = 123;
        public const int ExpTask = 124;
        public const int ExpLaunch = 125;
        public const int Silent = 126;
        public const int Direct = 127;
        public const int NodeList = 130;
        public const int OcxItem = 131;
        public const int ModuleId = 132;
        public const int CustFav = 133;
        public const int HomePage = 134;
        public const int Minimize = 135;
        public const int Undocked = 136;
        public const int Docked = 137;
        public const int PublicTask = 138;
        public const int LaunchUrl = 139;
        public const int BtnChange = 140;
        public const int StdBtnReload = 141;
        public const int MyBusiness = 142;
        public const int RegLoaded = 143;
        public const int Loaded = 144;
        /// <summary>
        /// V4Task, V4TaskNc and V4TaskAltCo are chosen for ten-character task commands, and their
        /// plain counterparts for all other lengths.
        /// </summary>
        public const int V4Task = 145;
        public const int PubModify = 149;
        public const int TaskReload = 150;
        public const int SetAutoHide = 151;
        public const int CoChange2 = 152;
        public const int TaskNc = 153;
        public const int V4TaskNc = 154;
        public const int TaskAltCo = 155;
        public const int V4TaskAltCo = 156;
        public const int SetLockFlags = 157;
        public const int GetLockFlags = 158;
        public const int Password = 160;
        public const int QueueView = 161;
        public const int LaunchBieTask = 162;
        public const int CleanupBie = 163;
        public const int StartView = 164;
        public const int BieAdmin = 165;
        public const int HelpPath = 166;
        public const int StartPageUpdate = 170;
        public const int CheckState = 171;
        public const int CustomerId = 180;
        public const int MasVersion = 181;
        public const int LaunchEmbedded = 182;
        public const int LaunchSaved = 186;
        public const int DisabledTasks = 191;
        public const int DirectByName = 192;
        public const int SetScaling = 193;
        public const int LauncherVersion = 194;
        public const int MerchantSubmission = 200;
        public const int PaymentDashboard = 201;
        public const int IsSubscriptionLauncher = 202;
        public const int ResetTheme = 203;
        public const int IsToolbar = 204;
        public const int ExitToolbar = 205;
        public const int DpiChanged = 206;
        public const int SetFocus = 207;

        /// <summary>
        /// Builds a map from each constant's value to its field name, for example 145 to "V4Task".
        /// Every value must be unique, because Dictionary.Add throws ArgumentException on a
        /// repeated key; a new constant that reuses a number makes this method throw at run time.
        /// </summary>
        public static Dictionary<int, String> ToDictionary()
        {
            Dictionary<int, String> dictionary = new Dictionary<int, string>();
            // IsLiteral combined with !IsInitOnly keeps only const fields, so a static readonly
            // field added here would be left out of the map.
            foreach (System.Reflection.FieldInfo fieldInfo in typeof(CommandMessageParams).GetFields(System.Reflection.BindingFlags.Static 
                | System.Reflection.BindingFlags.Public).Where((System.Reflection.FieldInfo fi) => { return fi.IsLiteral && !fi.IsInitOnly; }).ToList())
            {
                // GetRawConstantValue reads the compiled constant without needing an instance, and
                // Convert.ToInt32 would throw for a non-numeric constant.
                int value = Convert.ToInt32(fieldInfo.GetRawConstantValue());
                dictionary.Add(value, fieldInfo.Name);
            }
            return dictionary;
        }

    }
}
