using System.Windows.Forms;

namespace SyreLix
{
    /// <summary>
    /// Base of the panels that show and configure one device.
    /// </summary>
    public class DevicePanel : UserControl
    {
        protected IDevice mDevice;

        public virtual IDevice Device
        {
            get { return mDevice; }
            set { mDevice = value; }
        }

        public virtual string GetDescription()
        {
            return mDevice?.ToString();
        }
    }
}
