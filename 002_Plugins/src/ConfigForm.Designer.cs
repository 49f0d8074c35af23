using System;
using System.ComponentModel;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using Plugininterface;

namespace Plugins
{
    public class ConfigForm : Form
    {
        private Entry UC;
        private UCCNCplugin Pluginmain;

        public long interval = 10L;
        public long pulselength = 1000L;
        public int port = 0;
        public int pin = 0;
        
        

        public ConfigForm(UCCNCplugin Pluginmain)
        {
            Thread.CurrentThread.CurrentUICulture = new System.Globalization.CultureInfo("en-US", false);
            Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("en-US", false);
            UC = Pluginmain.UC;

            this.Pluginmain = Pluginmain;
            this.InitializeComponent();
            
        }

        private void ConfigForm_Load(object sender, EventArgs e)
        {
           
        }

        private void ConfigForm_FormClosing(object sender, FormClosingEventArgs e)
        {
        }

        
        
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private IContainer components = null;

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.SuspendLayout();
            // 
            // ConfigForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(579, 195);
            this.Name = "ConfigForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "ConfigForm";
            this.TopMost = true;
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.ConfigForm_FormClosing);
            this.Load += new System.EventHandler(this.ConfigForm_Load);
            this.ResumeLayout(false);

        }
    }
   
}
