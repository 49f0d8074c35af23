using System.Windows.Forms;

namespace Plugins
{
    /// <summary>
    /// Shows the motion controller's ten debug values, which Loop_event writes into label1 to
    /// label10.
    /// </summary>
    public partial class PluginForm : Form
    {
        private UCCNCplugin Pluginmain;

        public PluginForm(UCCNCplugin Pluginmain)
        {
            this.Pluginmain = Pluginmain;
            InitializeComponent();
        }
    }
}
