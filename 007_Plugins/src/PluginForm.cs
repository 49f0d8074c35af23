using System;
using System.Windows.Forms;

namespace Plugins
{
    /// <summary>
    /// The plug-in's window and settings: it edits the pendant settings that LoadParam reads and
    /// SaveParam writes, and shows the connection and pendant state that DisplayData holds.
    /// </summary>
    public partial class PluginForm : Form
    {
        private UCCNCplugin Pluginmain;
        private bool filling;

        public PluginForm(UCCNCplugin Pluginmain)
        {
            this.Pluginmain = Pluginmain;
            InitializeComponent();
            DisplayData LCD = Pluginmain.LCD;
            filling = true;
            LEDidoinput.Value = LCD.LEDido;
            LCDidoinput.Value = LCD.LCDido;
            LEDfenyinput.Value = LCD.LEDfeny;
            Tizedesinput.Value = LCD.Tizedes;
            RFCHinput.Value = LCD.RFCH;
            Regioninput.Value = LCD.Region;
            MPGFilterinput.Value = LCD.MPGFilter;
            MPGSpeedMultiplierinput.Value = (decimal)LCD.MPGSpeedMultiplier;
            filling = false;
        }

        /// <summary>
        /// Every edit is taken into the display data at once, and PLoad makes the loop send the
        /// settings to the pendant again.
        /// </summary>
        private void Setting_ValueChanged(object sender, EventArgs e)
        {
            if (filling) return;
            DisplayData LCD = Pluginmain.LCD;
            LCD.LEDido = (int)LEDidoinput.Value;
            LCD.LCDido = (int)LCDidoinput.Value;
            LCD.LEDfeny = (int)LEDfenyinput.Value;
            LCD.Tizedes = (int)Tizedesinput.Value;
            LCD.RFCH = (int)RFCHinput.Value;
            LCD.Region = (int)Regioninput.Value;
            LCD.MPGFilter = (int)MPGFilterinput.Value;
            LCD.MPGSpeedMultiplier = (double)MPGSpeedMultiplierinput.Value;
            LCD.PLoad = true;
        }

        public void PluginformUpdate()
        {
            DisplayData LCD = Pluginmain.LCD;
            Statuslabel.Text = "USB state: " + LCD.USBState + "   Open error: " + LCD.Temp1 + Environment.NewLine
                + "RF connected: " + LCD.RFconnect + "   RF signal: " + LCD.RFant + Environment.NewLine
                + "Keys: " + LCD.KeyKod + "   MPG: " + LCD.MPG + "   MPG mode: " + LCD.MPGmode;
        }

        public void Closeform()
        {
            Close();
        }
    }
}
