namespace Plugins
{
    partial class PluginForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.Statuslabel = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.LEDidolabel = new System.Windows.Forms.Label();
            this.LEDidoinput = new System.Windows.Forms.NumericUpDown();
            this.LCDidolabel = new System.Windows.Forms.Label();
            this.LCDidoinput = new System.Windows.Forms.NumericUpDown();
            this.LEDfenylabel = new System.Windows.Forms.Label();
            this.LEDfenyinput = new System.Windows.Forms.NumericUpDown();
            this.Tizedeslabel = new System.Windows.Forms.Label();
            this.Tizedesinput = new System.Windows.Forms.NumericUpDown();
            this.RFCHlabel = new System.Windows.Forms.Label();
            this.RFCHinput = new System.Windows.Forms.NumericUpDown();
            this.Regionlabel = new System.Windows.Forms.Label();
            this.Regioninput = new System.Windows.Forms.NumericUpDown();
            this.MPGFilterlabel = new System.Windows.Forms.Label();
            this.MPGFilterinput = new System.Windows.Forms.NumericUpDown();
            this.MPGSpeedMultiplierlabel = new System.Windows.Forms.Label();
            this.MPGSpeedMultiplierinput = new System.Windows.Forms.NumericUpDown();
            this.SuspendLayout();
            // 
            // LEDidolabel
            // 
            this.LEDidolabel.AutoSize = true;
            this.LEDidolabel.Location = new System.Drawing.Point(12, 15);
            this.LEDidolabel.Name = "LEDidolabel";
            this.LEDidolabel.Text = "Background time";
            // 
            // LEDidoinput
            // 
            this.LEDidoinput.DecimalPlaces = 0;
            this.LEDidoinput.Location = new System.Drawing.Point(150, 12);
            this.LEDidoinput.Maximum = new decimal(23);
            this.LEDidoinput.Minimum = new decimal(0);
            this.LEDidoinput.Name = "LEDidoinput";
            this.LEDidoinput.Size = new System.Drawing.Size(90, 20);
            this.LEDidoinput.ValueChanged += new System.EventHandler(this.Setting_ValueChanged);
            // 
            // LCDidolabel
            // 
            this.LCDidolabel.AutoSize = true;
            this.LCDidolabel.Location = new System.Drawing.Point(12, 43);
            this.LCDidolabel.Name = "LCDidolabel";
            this.LCDidolabel.Text = "Power time";
            // 
            // LCDidoinput
            // 
            this.LCDidoinput.DecimalPlaces = 0;
            this.LCDidoinput.Location = new System.Drawing.Point(150, 40);
            this.LCDidoinput.Maximum = new decimal(23);
            this.LCDidoinput.Minimum = new decimal(0);
            this.LCDidoinput.Name = "LCDidoinput";
            this.LCDidoinput.Size = new System.Drawing.Size(90, 20);
            this.LCDidoinput.ValueChanged += new System.EventHandler(this.Setting_ValueChanged);
            // 
            // LEDfenylabel
            // 
            this.LEDfenylabel.AutoSize = true;
            this.LEDfenylabel.Location = new System.Drawing.Point(12, 71);
            this.LEDfenylabel.Name = "LEDfenylabel";
            this.LEDfenylabel.Text = "Background brightness";
            // 
            // LEDfenyinput
            // 
            this.LEDfenyinput.DecimalPlaces = 0;
            this.LEDfenyinput.Location = new System.Drawing.Point(150, 68);
            this.LEDfenyinput.Maximum = new decimal(10);
            this.LEDfenyinput.Minimum = new decimal(0);
            this.LEDfenyinput.Name = "LEDfenyinput";
            this.LEDfenyinput.Size = new System.Drawing.Size(90, 20);
            this.LEDfenyinput.ValueChanged += new System.EventHandler(this.Setting_ValueChanged);
            // 
            // Tizedeslabel
            // 
            this.Tizedeslabel.AutoSize = true;
            this.Tizedeslabel.Location = new System.Drawing.Point(12, 99);
            this.Tizedeslabel.Name = "Tizedeslabel";
            this.Tizedeslabel.Text = "Decimal places";
            // 
            // Tizedesinput
            // 
            this.Tizedesinput.DecimalPlaces = 0;
            this.Tizedesinput.Location = new System.Drawing.Point(150, 96);
            this.Tizedesinput.Maximum = new decimal(4);
            this.Tizedesinput.Minimum = new decimal(0);
            this.Tizedesinput.Name = "Tizedesinput";
            this.Tizedesinput.Size = new System.Drawing.Size(90, 20);
            this.Tizedesinput.ValueChanged += new System.EventHandler(this.Setting_ValueChanged);
            // 
            // RFCHlabel
            // 
            this.RFCHlabel.AutoSize = true;
            this.RFCHlabel.Location = new System.Drawing.Point(12, 127);
            this.RFCHlabel.Name = "RFCHlabel";
            this.RFCHlabel.Text = "RF channel";
            // 
            // RFCHinput
            // 
            this.RFCHinput.DecimalPlaces = 0;
            this.RFCHinput.Location = new System.Drawing.Point(150, 124);
            this.RFCHinput.Maximum = new decimal(3);
            this.RFCHinput.Minimum = new decimal(0);
            this.RFCHinput.Name = "RFCHinput";
            this.RFCHinput.Size = new System.Drawing.Size(90, 20);
            this.RFCHinput.ValueChanged += new System.EventHandler(this.Setting_ValueChanged);
            // 
            // Regionlabel
            // 
            this.Regionlabel.AutoSize = true;
            this.Regionlabel.Location = new System.Drawing.Point(12, 155);
            this.Regionlabel.Name = "Regionlabel";
            this.Regionlabel.Text = "Region";
            // 
            // Regioninput
            // 
            this.Regioninput.DecimalPlaces = 0;
            this.Regioninput.Location = new System.Drawing.Point(150, 152);
            this.Regioninput.Maximum = new decimal(1);
            this.Regioninput.Minimum = new decimal(0);
            this.Regioninput.Name = "Regioninput";
            this.Regioninput.Size = new System.Drawing.Size(90, 20);
            this.Regioninput.ValueChanged += new System.EventHandler(this.Setting_ValueChanged);
            // 
            // MPGFilterlabel
            // 
            this.MPGFilterlabel.AutoSize = true;
            this.MPGFilterlabel.Location = new System.Drawing.Point(12, 183);
            this.MPGFilterlabel.Name = "MPGFilterlabel";
            this.MPGFilterlabel.Text = "MPG filter";
            // 
            // MPGFilterinput
            // 
            this.MPGFilterinput.DecimalPlaces = 0;
            this.MPGFilterinput.Location = new System.Drawing.Point(150, 180);
            this.MPGFilterinput.Maximum = new decimal(25);
            this.MPGFilterinput.Minimum = new decimal(0);
            this.MPGFilterinput.Name = "MPGFilterinput";
            this.MPGFilterinput.Size = new System.Drawing.Size(90, 20);
            this.MPGFilterinput.ValueChanged += new System.EventHandler(this.Setting_ValueChanged);
            // 
            // MPGSpeedMultiplierlabel
            // 
            this.MPGSpeedMultiplierlabel.AutoSize = true;
            this.MPGSpeedMultiplierlabel.Location = new System.Drawing.Point(12, 211);
            this.MPGSpeedMultiplierlabel.Name = "MPGSpeedMultiplierlabel";
            this.MPGSpeedMultiplierlabel.Text = "MPG speed multiplier";
            // 
            // MPGSpeedMultiplierinput
            // 
            this.MPGSpeedMultiplierinput.DecimalPlaces = 3;
            this.MPGSpeedMultiplierinput.Location = new System.Drawing.Point(150, 208);
            this.MPGSpeedMultiplierinput.Maximum = new decimal(10000);
            this.MPGSpeedMultiplierinput.Minimum = 0.001M;
            this.MPGSpeedMultiplierinput.Name = "MPGSpeedMultiplierinput";
            this.MPGSpeedMultiplierinput.Size = new System.Drawing.Size(90, 20);
            this.MPGSpeedMultiplierinput.ValueChanged += new System.EventHandler(this.Setting_ValueChanged);
            // 
            // Statuslabel
            // 
            this.Statuslabel.AutoSize = true;
            this.Statuslabel.Location = new System.Drawing.Point(12, 240);
            this.Statuslabel.Name = "Statuslabel";
            this.Statuslabel.Text = "";
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.ForeColor = System.Drawing.Color.Red;
            this.label4.Location = new System.Drawing.Point(12, 290);
            this.label4.Name = "label4";
            this.label4.Text = "";
            // 
            // PluginForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(320, 320);
            this.Controls.Add(this.LEDidolabel);
            this.Controls.Add(this.LEDidoinput);
            this.Controls.Add(this.LCDidolabel);
            this.Controls.Add(this.LCDidoinput);
            this.Controls.Add(this.LEDfenylabel);
            this.Controls.Add(this.LEDfenyinput);
            this.Controls.Add(this.Tizedeslabel);
            this.Controls.Add(this.Tizedesinput);
            this.Controls.Add(this.RFCHlabel);
            this.Controls.Add(this.RFCHinput);
            this.Controls.Add(this.Regionlabel);
            this.Controls.Add(this.Regioninput);
            this.Controls.Add(this.MPGFilterlabel);
            this.Controls.Add(this.MPGFilterinput);
            this.Controls.Add(this.MPGSpeedMultiplierlabel);
            this.Controls.Add(this.MPGSpeedMultiplierinput);
            this.Controls.Add(this.Statuslabel);
            this.Controls.Add(this.label4);
            this.Name = "PluginForm";
            this.Text = "UCR200 Plugin";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        private System.Windows.Forms.Label Statuslabel;
        public System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label LEDidolabel;
        private System.Windows.Forms.NumericUpDown LEDidoinput;
        private System.Windows.Forms.Label LCDidolabel;
        private System.Windows.Forms.NumericUpDown LCDidoinput;
        private System.Windows.Forms.Label LEDfenylabel;
        private System.Windows.Forms.NumericUpDown LEDfenyinput;
        private System.Windows.Forms.Label Tizedeslabel;
        private System.Windows.Forms.NumericUpDown Tizedesinput;
        private System.Windows.Forms.Label RFCHlabel;
        private System.Windows.Forms.NumericUpDown RFCHinput;
        private System.Windows.Forms.Label Regionlabel;
        private System.Windows.Forms.NumericUpDown Regioninput;
        private System.Windows.Forms.Label MPGFilterlabel;
        private System.Windows.Forms.NumericUpDown MPGFilterinput;
        private System.Windows.Forms.Label MPGSpeedMultiplierlabel;
        private System.Windows.Forms.NumericUpDown MPGSpeedMultiplierinput;
    }
}
