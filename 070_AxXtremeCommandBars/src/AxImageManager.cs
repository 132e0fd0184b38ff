using System.ComponentModel;

namespace AxXtremeCommandBars
{
    // Wrapper class for the image manager control
    [System.Windows.Forms.AxHost.ClsidAttribute("{ce5bff46-02f0-4469-be64-effca647146c}"), DesignTimeVisible(true)]
    public class AxImageManager : ManagedAxHost
    {
        private XtremeCommandBars.ImageManager ocx;

        public AxImageManager()
            : base("ce5bff46-02f0-4469-be64-effca647146c")
        {
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual XtremeCommandBars.ImageManagerIcons Icons => ocx.Icons;

        protected override void AttachInterfaces()
        {
            try
            {
                ocx = (XtremeCommandBars.ImageManager)GetOcx();
            }
            catch (System.Exception)
            {
            }
        }
    }
}
