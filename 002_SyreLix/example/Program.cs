using System;
using System.Windows.Forms;

namespace SyreLix.Example
{
    /// <summary>
    /// The host's part of showing an EQUAD: scan for it, then show a DevicePanelEQUAD for the
    /// first one found.
    /// </summary>
    public static class Program
    {
        [STAThread]
        public static void Main()
        {
            Application.EnableVisualStyles();
            var manager = new DeviceManager();
            manager.Initialize(null, new[] { "EQUAD" }, true);
            var equad = manager.GetDeviceOfType(0, typeof(EQUAD));
            if (equad == null)
            {
                MessageBox.Show("No EQUAD found.", Application.ProductName);
                return;
            }
            var panel = new DevicePanelEQUAD { Device = equad, Dock = DockStyle.Fill };
            var form = new Form { Text = panel.GetDescription() + " " + equad.SerialNumber, ClientSize = panel.Size };
            form.Controls.Add(panel);
            form.FormClosed += (s, e) => manager.Shutdown();
            Application.Run(form);
        }
    }
}
