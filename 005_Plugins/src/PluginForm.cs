using System;
using System.Windows.Forms;

namespace Plugins
{
    /// <summary>
    /// Shows the stored position, the status and the lift and return lamps, and holds the machine
    /// Z to lift to, which is saved to the profile whenever the user changes it.
    /// </summary>
    public partial class PluginForm : Form
    {
        private UCCNCplugin Pluginmain;

        public PluginForm(UCCNCplugin Pluginmain)
        {
            this.Pluginmain = Pluginmain;
            InitializeComponent();
        }

        private void ZplungeTextbox_TextChanged(object sender, EventArgs e)
        {
            Pluginmain.UC.Writekey("Printer3Dplugin", "Zplunge", ZplungeTextbox.Text);
        }
    }
}
