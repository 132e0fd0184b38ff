/*
 * Gives the main form one static log4net logger, shared by all its instances and named after the
 * class that declares it.
 */
using System.Reflection;
using System.Windows.Forms;
using DevExpress.LookAndFeel;
using DevExpress.Skins;
using DevExpress.UserSkins;
using DevExpress.Utils;
using DevExpress.Utils.Menu;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraNavBar;
using log4net;
using Newtonsoft.Json;
using Sage.Erp100.Common;
using Sage.Erp100.Common.Interfaces;
using Sage.Erp100.Launcher.Command;
using Sage.Erp100.Launcher.Data;
using Sage.Erp100.Launcher.Data.Interfaces;
using Sage.Erp100.Launcher.Properties;
using Sage.Erp100.Launcher.State;

namespace Sage.Erp100.Launcher
{
    public partial class MainForm : RibbonForm, ILauncher
    {
        /// <summary>
        /// Inside a static field initializer, MethodBase.GetCurrentMethod().DeclaringType is
        /// MainForm, so entries are logged under that type.
        /// </summary>
        private static readonly ILog _log = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType);
    }
}
