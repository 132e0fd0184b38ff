/*
 * Shows a dialog for picking another module. The caller passes the module elements and the current
 * module's id, the Load handler fills the list, and after the dialog closes the caller reads
 * Selected. OK and Cancel set the dialog result, and a double-click on the list acts as OK.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using Sage.Erp100.Common;
using Sage.Erp100.Launcher.Data;
using Sage.Erp100.Launcher.Data.Interfaces;
using Sage.Erp100.Launcher.Properties;

namespace Sage.Erp100.Launcher
{
    internal partial class ModuleForm : XtraForm
    {
        private readonly List<ILauncherElement> _moduleElements;

        /// <summary>
        /// Null when nothing is selected; otherwise it is the element stored as the item's value
        /// when the list was filled.
        /// </summary>
        public ILauncherElement Selected
        {
            get
            {
                ImageListBoxItem value = Modules.SelectedItem as ImageListBoxItem;
                if (value == null)
                    return null;

                return value.Value as ILauncherElement;
            }
        }

        private readonly string _currentModule;

        public ModuleForm(List<ILauncherElement> moduleElements, string currentModule)
        {
            _moduleElements = moduleElements ?? throw new ArgumentNullException("moduleElements");
            _currentModule = currentModule;

            InitializeComponent();
        }

        private void ModuleForm_Load(object sender, EventArgs e)
        {
            Modules.ImageList = ImageUtils.SmallImages;
            int moduleImageId = ImageUtils.SmallImageIndex("module");

            // The current module is left out, matched by id ignoring case; hidden modules are
            // skipped, and every listed module gets the same icon.
            foreach (ILauncherElement module in _moduleElements.Where(module => !string.Equals(module.Id, _currentModule, StringComparison.OrdinalIgnoreCase)))
            {
                if (!module.Visible)
                    continue;

                Modules.Items.Add(module, moduleImageId);
            }

            // Preselecting the first entry keeps OK enabled; with no other visible module the list
            // stays empty and OK is disabled.
            if (Modules.Items.Count > 0)
                Modules.SelectedIndex = 0;

            btnOk.Enabled = Modules.SelectedItem != null;
        }

        private void Modules_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            btnOk.PerformClick();
        }
    }
}
