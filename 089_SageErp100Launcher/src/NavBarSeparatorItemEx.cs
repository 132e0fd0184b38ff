/*
 * A nav bar separator item with a fixed caption that is always enabled; by default it is a
 * separator that cannot be selected but can be dragged.
 */
using System.Windows.Forms;
using DevExpress.XtraNavBar;

namespace Sage.Erp100.Launcher
{
    public class NavBarSeparatorItemEx : NavBarSeparatorItem
    {
        private bool _isSeparator = true;
        private const string SeparatorName = "Separator";
        private bool _canDrag = true;

        public override bool IsSeparator()
        {
            return _isSeparator;
        }

        public override string Caption
        {
            get { return SeparatorName; }
            set
            {
                //Nothing changes
            }
        }

        public override bool Enabled
        {
            get { return true; }
            set
            {
                //Nothing changes
            }
        }

        public bool CanSelect
        {
            get { return !_isSeparator; }
            // CanSelect and IsSeparator share one flag, so setting CanSelect to true makes
            // IsSeparator return false.
            set { _isSeparator = !value; }
        }

        public override bool CanDrag
        {
            get { return _canDrag; }
            set { _canDrag = value; }
        }
    }
}
