/*
 * Builds an empty, always-on-top configuration dialog centred on screen, which the plugin shows
 * modally from its configure event. The constructor takes the plugin's Entry object before the
 * layout is built, and the interval, pulse length, port and pin fields only hold their defaults
 * here.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Plugininterface;
using System.Threading;
using System.Globalization;

namespace Plugins
{
    public class ConfigForm : Form
    {
        Entry UC;
        UCCNCplugin Pluginmain;
        private IContainer components = null;

        public ConfigForm(UCCNCplugin Pluginmain)
        {
            // With en-US set here, number text on this thread uses a dot as the decimal separator.
            Thread.CurrentThread.CurrentUICulture = new CultureInfo("en-US", false);
            Thread.CurrentThread.CurrentCulture = new CultureInfo("en-US", false);

            UC = Pluginmain.UC;
            this.Pluginmain = Pluginmain;
            InitializeComponent();
        }
        public long interval = 10;
        public long pulselength = 1000;
        public int port = 0;
        public int pin = 0;

        private void ConfigForm_Load(object sender, EventArgs e)
        {
        }

        private void ConfigForm_FormClosing(object sender, FormClosingEventArgs e)
        {
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.SuspendLayout();
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(579, 195);
            this.Name = "ConfigForm";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "ConfigForm";
            this.TopMost = true;
            this.FormClosing += new FormClosingEventHandler(this.ConfigForm_FormClosing);
            this.Load += new EventHandler(this.ConfigForm_Load);
            this.ResumeLayout(false);
        }
    }
}
