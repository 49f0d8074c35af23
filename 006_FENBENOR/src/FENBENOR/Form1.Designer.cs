namespace FENBENOR
{
    partial class Form1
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
            this.Openbutton = new System.Windows.Forms.Button();
            this.Layerscombobox = new System.Windows.Forms.ComboBox();
            this.Operationcombobox = new System.Windows.Forms.ComboBox();
            this.Directioncombobox = new System.Windows.Forms.ComboBox();
            this.Generatebutton = new System.Windows.Forms.Button();
            this.Savebutton = new System.Windows.Forms.Button();
            this.pb4 = new System.Windows.Forms.PictureBox();
            this.Codeview = new System.Windows.Forms.TextBox();
            this.Tooldialabel = new System.Windows.Forms.Label();
            this.Tooldiainput = new System.Windows.Forms.NumericUpDown();
            this.Overlaplabel = new System.Windows.Forms.Label();
            this.Overlapinput = new System.Windows.Forms.NumericUpDown();
            this.Startdepthlabel = new System.Windows.Forms.Label();
            this.Startdepthinput = new System.Windows.Forms.NumericUpDown();
            this.Cutdepthlabel = new System.Windows.Forms.Label();
            this.Cutdepthinput = new System.Windows.Forms.NumericUpDown();
            this.Depthperpasslabel = new System.Windows.Forms.Label();
            this.Depthperpassinput = new System.Windows.Forms.NumericUpDown();
            this.SafeZlabel = new System.Windows.Forms.Label();
            this.SafeZinput = new System.Windows.Forms.NumericUpDown();
            this.Feedlabel = new System.Windows.Forms.Label();
            this.Feedinput = new System.Windows.Forms.NumericUpDown();
            this.Plungelabel = new System.Windows.Forms.Label();
            this.Plungeinput = new System.Windows.Forms.NumericUpDown();
            this.Spindlelabel = new System.Windows.Forms.Label();
            this.Spindleinput = new System.Windows.Forms.NumericUpDown();
            this.SuspendLayout();
            // 
            // Openbutton
            // 
            this.Openbutton.Location = new System.Drawing.Point(12, 12);
            this.Openbutton.Name = "Openbutton";
            this.Openbutton.Size = new System.Drawing.Size(218, 23);
            this.Openbutton.Text = "Open DXF";
            this.Openbutton.Click += new System.EventHandler(this.Openbutton_Click);
            // 
            // Layerscombobox
            // 
            this.Layerscombobox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.Layerscombobox.Location = new System.Drawing.Point(12, 42);
            this.Layerscombobox.Name = "Layerscombobox";
            this.Layerscombobox.Size = new System.Drawing.Size(218, 21);
            // 
            // Operationcombobox
            // 
            this.Operationcombobox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.Operationcombobox.Items.AddRange(new object[] { "Profile cut", "Cut on the line", "Spiral drill", "Pocket", "Drill" });
            this.Operationcombobox.Location = new System.Drawing.Point(12, 70);
            this.Operationcombobox.Name = "Operationcombobox";
            this.Operationcombobox.Size = new System.Drawing.Size(105, 21);
            // 
            // Directioncombobox
            // 
            this.Directioncombobox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.Directioncombobox.Items.AddRange(new object[] { "Climb", "Conventional" });
            this.Directioncombobox.Location = new System.Drawing.Point(125, 70);
            this.Directioncombobox.Name = "Directioncombobox";
            this.Directioncombobox.Size = new System.Drawing.Size(105, 21);
            // 
            // Tooldialabel
            // 
            this.Tooldialabel.AutoSize = true;
            this.Tooldialabel.Location = new System.Drawing.Point(12, 103);
            this.Tooldialabel.Name = "Tooldialabel";
            this.Tooldialabel.Text = "Tool diameter";
            // 
            // Tooldiainput
            // 
            this.Tooldiainput.DecimalPlaces = 3;
            this.Tooldiainput.Location = new System.Drawing.Point(110, 100);
            this.Tooldiainput.Maximum = new decimal(100);
            this.Tooldiainput.Minimum = 0.01M;
            this.Tooldiainput.Name = "Tooldiainput";
            this.Tooldiainput.Size = new System.Drawing.Size(120, 20);
            this.Tooldiainput.Value = new decimal(3);
            // 
            // Overlaplabel
            // 
            this.Overlaplabel.AutoSize = true;
            this.Overlaplabel.Location = new System.Drawing.Point(12, 131);
            this.Overlaplabel.Name = "Overlaplabel";
            this.Overlaplabel.Text = "Overlap %";
            // 
            // Overlapinput
            // 
            this.Overlapinput.DecimalPlaces = 0;
            this.Overlapinput.Location = new System.Drawing.Point(110, 128);
            this.Overlapinput.Maximum = new decimal(99);
            this.Overlapinput.Minimum = new decimal(0);
            this.Overlapinput.Name = "Overlapinput";
            this.Overlapinput.Size = new System.Drawing.Size(120, 20);
            this.Overlapinput.Value = new decimal(40);
            // 
            // Startdepthlabel
            // 
            this.Startdepthlabel.AutoSize = true;
            this.Startdepthlabel.Location = new System.Drawing.Point(12, 159);
            this.Startdepthlabel.Name = "Startdepthlabel";
            this.Startdepthlabel.Text = "Start depth";
            // 
            // Startdepthinput
            // 
            this.Startdepthinput.DecimalPlaces = 3;
            this.Startdepthinput.Location = new System.Drawing.Point(110, 156);
            this.Startdepthinput.Maximum = new decimal(1000);
            this.Startdepthinput.Minimum = new decimal(-1000);
            this.Startdepthinput.Name = "Startdepthinput";
            this.Startdepthinput.Size = new System.Drawing.Size(120, 20);
            this.Startdepthinput.Value = new decimal(0);
            // 
            // Cutdepthlabel
            // 
            this.Cutdepthlabel.AutoSize = true;
            this.Cutdepthlabel.Location = new System.Drawing.Point(12, 187);
            this.Cutdepthlabel.Name = "Cutdepthlabel";
            this.Cutdepthlabel.Text = "Cut depth";
            // 
            // Cutdepthinput
            // 
            this.Cutdepthinput.DecimalPlaces = 3;
            this.Cutdepthinput.Location = new System.Drawing.Point(110, 184);
            this.Cutdepthinput.Maximum = new decimal(0);
            this.Cutdepthinput.Minimum = new decimal(-1000);
            this.Cutdepthinput.Name = "Cutdepthinput";
            this.Cutdepthinput.Size = new System.Drawing.Size(120, 20);
            this.Cutdepthinput.Value = new decimal(-2);
            // 
            // Depthperpasslabel
            // 
            this.Depthperpasslabel.AutoSize = true;
            this.Depthperpasslabel.Location = new System.Drawing.Point(12, 215);
            this.Depthperpasslabel.Name = "Depthperpasslabel";
            this.Depthperpasslabel.Text = "Depth per pass";
            // 
            // Depthperpassinput
            // 
            this.Depthperpassinput.DecimalPlaces = 3;
            this.Depthperpassinput.Location = new System.Drawing.Point(110, 212);
            this.Depthperpassinput.Maximum = new decimal(1000);
            this.Depthperpassinput.Minimum = 0.001M;
            this.Depthperpassinput.Name = "Depthperpassinput";
            this.Depthperpassinput.Size = new System.Drawing.Size(120, 20);
            this.Depthperpassinput.Value = new decimal(1);
            // 
            // SafeZlabel
            // 
            this.SafeZlabel.AutoSize = true;
            this.SafeZlabel.Location = new System.Drawing.Point(12, 243);
            this.SafeZlabel.Name = "SafeZlabel";
            this.SafeZlabel.Text = "Safe Z";
            // 
            // SafeZinput
            // 
            this.SafeZinput.DecimalPlaces = 3;
            this.SafeZinput.Location = new System.Drawing.Point(110, 240);
            this.SafeZinput.Maximum = new decimal(1000);
            this.SafeZinput.Minimum = new decimal(-1000);
            this.SafeZinput.Name = "SafeZinput";
            this.SafeZinput.Size = new System.Drawing.Size(120, 20);
            this.SafeZinput.Value = new decimal(5);
            // 
            // Feedlabel
            // 
            this.Feedlabel.AutoSize = true;
            this.Feedlabel.Location = new System.Drawing.Point(12, 271);
            this.Feedlabel.Name = "Feedlabel";
            this.Feedlabel.Text = "Feed";
            // 
            // Feedinput
            // 
            this.Feedinput.DecimalPlaces = 0;
            this.Feedinput.Location = new System.Drawing.Point(110, 268);
            this.Feedinput.Maximum = new decimal(100000);
            this.Feedinput.Minimum = new decimal(1);
            this.Feedinput.Name = "Feedinput";
            this.Feedinput.Size = new System.Drawing.Size(120, 20);
            this.Feedinput.Value = new decimal(600);
            // 
            // Plungelabel
            // 
            this.Plungelabel.AutoSize = true;
            this.Plungelabel.Location = new System.Drawing.Point(12, 299);
            this.Plungelabel.Name = "Plungelabel";
            this.Plungelabel.Text = "Plunge rate";
            // 
            // Plungeinput
            // 
            this.Plungeinput.DecimalPlaces = 0;
            this.Plungeinput.Location = new System.Drawing.Point(110, 296);
            this.Plungeinput.Maximum = new decimal(100000);
            this.Plungeinput.Minimum = new decimal(1);
            this.Plungeinput.Name = "Plungeinput";
            this.Plungeinput.Size = new System.Drawing.Size(120, 20);
            this.Plungeinput.Value = new decimal(200);
            // 
            // Spindlelabel
            // 
            this.Spindlelabel.AutoSize = true;
            this.Spindlelabel.Location = new System.Drawing.Point(12, 327);
            this.Spindlelabel.Name = "Spindlelabel";
            this.Spindlelabel.Text = "Spindle speed";
            // 
            // Spindleinput
            // 
            this.Spindleinput.DecimalPlaces = 0;
            this.Spindleinput.Location = new System.Drawing.Point(110, 324);
            this.Spindleinput.Maximum = new decimal(100000);
            this.Spindleinput.Minimum = new decimal(0);
            this.Spindleinput.Name = "Spindleinput";
            this.Spindleinput.Size = new System.Drawing.Size(120, 20);
            this.Spindleinput.Value = new decimal(10000);
            // 
            // Generatebutton
            // 
            this.Generatebutton.Location = new System.Drawing.Point(12, 360);
            this.Generatebutton.Name = "Generatebutton";
            this.Generatebutton.Size = new System.Drawing.Size(105, 23);
            this.Generatebutton.Text = "Generate";
            this.Generatebutton.Click += new System.EventHandler(this.Generatebutton_Click);
            // 
            // Savebutton
            // 
            this.Savebutton.Location = new System.Drawing.Point(125, 360);
            this.Savebutton.Name = "Savebutton";
            this.Savebutton.Size = new System.Drawing.Size(105, 23);
            this.Savebutton.Text = "Save G-code";
            this.Savebutton.Click += new System.EventHandler(this.Savebutton_Click);
            // 
            // pb4
            // 
            this.pb4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pb4.Location = new System.Drawing.Point(245, 12);
            this.pb4.Name = "pb4";
            this.pb4.Size = new System.Drawing.Size(440, 380);
            // 
            // Codeview
            // 
            this.Codeview.Location = new System.Drawing.Point(695, 12);
            this.Codeview.Multiline = true;
            this.Codeview.Name = "Codeview";
            this.Codeview.ReadOnly = true;
            this.Codeview.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.Codeview.Size = new System.Drawing.Size(200, 380);
            // 
            // Form1
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(907, 404);
            this.Controls.Add(this.Openbutton);
            this.Controls.Add(this.Layerscombobox);
            this.Controls.Add(this.Operationcombobox);
            this.Controls.Add(this.Directioncombobox);
            this.Controls.Add(this.Tooldialabel);
            this.Controls.Add(this.Tooldiainput);
            this.Controls.Add(this.Overlaplabel);
            this.Controls.Add(this.Overlapinput);
            this.Controls.Add(this.Startdepthlabel);
            this.Controls.Add(this.Startdepthinput);
            this.Controls.Add(this.Cutdepthlabel);
            this.Controls.Add(this.Cutdepthinput);
            this.Controls.Add(this.Depthperpasslabel);
            this.Controls.Add(this.Depthperpassinput);
            this.Controls.Add(this.SafeZlabel);
            this.Controls.Add(this.SafeZinput);
            this.Controls.Add(this.Feedlabel);
            this.Controls.Add(this.Feedinput);
            this.Controls.Add(this.Plungelabel);
            this.Controls.Add(this.Plungeinput);
            this.Controls.Add(this.Spindlelabel);
            this.Controls.Add(this.Spindleinput);
            this.Controls.Add(this.Generatebutton);
            this.Controls.Add(this.Savebutton);
            this.Controls.Add(this.pb4);
            this.Controls.Add(this.Codeview);
            this.Name = "Form1";
            this.Text = "FENBENOR";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        private System.Windows.Forms.Button Openbutton;
        public System.Windows.Forms.ComboBox Layerscombobox;
        private System.Windows.Forms.ComboBox Operationcombobox;
        private System.Windows.Forms.ComboBox Directioncombobox;
        private System.Windows.Forms.Button Generatebutton;
        private System.Windows.Forms.Button Savebutton;
        public System.Windows.Forms.PictureBox pb4;
        public System.Windows.Forms.TextBox Codeview;
        private System.Windows.Forms.Label Tooldialabel;
        private System.Windows.Forms.NumericUpDown Tooldiainput;
        private System.Windows.Forms.Label Overlaplabel;
        private System.Windows.Forms.NumericUpDown Overlapinput;
        private System.Windows.Forms.Label Startdepthlabel;
        private System.Windows.Forms.NumericUpDown Startdepthinput;
        private System.Windows.Forms.Label Cutdepthlabel;
        private System.Windows.Forms.NumericUpDown Cutdepthinput;
        private System.Windows.Forms.Label Depthperpasslabel;
        private System.Windows.Forms.NumericUpDown Depthperpassinput;
        private System.Windows.Forms.Label SafeZlabel;
        private System.Windows.Forms.NumericUpDown SafeZinput;
        private System.Windows.Forms.Label Feedlabel;
        private System.Windows.Forms.NumericUpDown Feedinput;
        private System.Windows.Forms.Label Plungelabel;
        private System.Windows.Forms.NumericUpDown Plungeinput;
        private System.Windows.Forms.Label Spindlelabel;
        private System.Windows.Forms.NumericUpDown Spindleinput;
    }
}
