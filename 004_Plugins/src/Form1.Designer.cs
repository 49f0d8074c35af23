namespace Laserplugin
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
            this.Engravebutton = new System.Windows.Forms.Button();
            this.Resultlabel = new System.Windows.Forms.Label();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.LaserModelabel = new System.Windows.Forms.Label();
            this.LaserModeinput = new System.Windows.Forms.NumericUpDown();
            this.StartXlabel = new System.Windows.Forms.Label();
            this.StartXinput = new System.Windows.Forms.NumericUpDown();
            this.StartYlabel = new System.Windows.Forms.Label();
            this.StartYinput = new System.Windows.Forms.NumericUpDown();
            this.Feedlabel = new System.Windows.Forms.Label();
            this.Feedinput = new System.Windows.Forms.NumericUpDown();
            this.PointXlabel = new System.Windows.Forms.Label();
            this.PointXinput = new System.Windows.Forms.NumericUpDown();
            this.PointYlabel = new System.Windows.Forms.Label();
            this.PointYinput = new System.Windows.Forms.NumericUpDown();
            this.SuspendLayout();
            // 
            // LaserModelabel
            // 
            this.LaserModelabel.AutoSize = true;
            this.LaserModelabel.Location = new System.Drawing.Point(12, 15);
            this.LaserModelabel.Name = "LaserModelabel";
            this.LaserModelabel.Text = "Laser mode";
            // 
            // LaserModeinput
            // 
            this.LaserModeinput.DecimalPlaces = 0;
            this.LaserModeinput.Location = new System.Drawing.Point(100, 12);
            this.LaserModeinput.Maximum = new decimal(10);
            this.LaserModeinput.Minimum = new decimal(0);
            this.LaserModeinput.Name = "LaserModeinput";
            this.LaserModeinput.Size = new System.Drawing.Size(90, 20);
            this.LaserModeinput.Value = new decimal(0);
            // 
            // StartXlabel
            // 
            this.StartXlabel.AutoSize = true;
            this.StartXlabel.Location = new System.Drawing.Point(12, 43);
            this.StartXlabel.Name = "StartXlabel";
            this.StartXlabel.Text = "Start X";
            // 
            // StartXinput
            // 
            this.StartXinput.DecimalPlaces = 3;
            this.StartXinput.Location = new System.Drawing.Point(100, 40);
            this.StartXinput.Maximum = new decimal(10000);
            this.StartXinput.Minimum = new decimal(-10000);
            this.StartXinput.Name = "StartXinput";
            this.StartXinput.Size = new System.Drawing.Size(90, 20);
            this.StartXinput.Value = new decimal(0);
            // 
            // StartYlabel
            // 
            this.StartYlabel.AutoSize = true;
            this.StartYlabel.Location = new System.Drawing.Point(12, 71);
            this.StartYlabel.Name = "StartYlabel";
            this.StartYlabel.Text = "Start Y";
            // 
            // StartYinput
            // 
            this.StartYinput.DecimalPlaces = 3;
            this.StartYinput.Location = new System.Drawing.Point(100, 68);
            this.StartYinput.Maximum = new decimal(10000);
            this.StartYinput.Minimum = new decimal(-10000);
            this.StartYinput.Name = "StartYinput";
            this.StartYinput.Size = new System.Drawing.Size(90, 20);
            this.StartYinput.Value = new decimal(0);
            // 
            // Feedlabel
            // 
            this.Feedlabel.AutoSize = true;
            this.Feedlabel.Location = new System.Drawing.Point(12, 99);
            this.Feedlabel.Name = "Feedlabel";
            this.Feedlabel.Text = "Feed";
            // 
            // Feedinput
            // 
            this.Feedinput.DecimalPlaces = 1;
            this.Feedinput.Location = new System.Drawing.Point(100, 96);
            this.Feedinput.Maximum = new decimal(100000);
            this.Feedinput.Minimum = new decimal(0);
            this.Feedinput.Name = "Feedinput";
            this.Feedinput.Size = new System.Drawing.Size(90, 20);
            this.Feedinput.Value = new decimal(1000);
            // 
            // PointXlabel
            // 
            this.PointXlabel.AutoSize = true;
            this.PointXlabel.Location = new System.Drawing.Point(12, 127);
            this.PointXlabel.Name = "PointXlabel";
            this.PointXlabel.Text = "Point size X";
            // 
            // PointXinput
            // 
            this.PointXinput.DecimalPlaces = 3;
            this.PointXinput.Location = new System.Drawing.Point(100, 124);
            this.PointXinput.Maximum = new decimal(100);
            this.PointXinput.Minimum = new decimal(0.001);
            this.PointXinput.Name = "PointXinput";
            this.PointXinput.Size = new System.Drawing.Size(90, 20);
            this.PointXinput.Value = new decimal(0.1);
            // 
            // PointYlabel
            // 
            this.PointYlabel.AutoSize = true;
            this.PointYlabel.Location = new System.Drawing.Point(12, 155);
            this.PointYlabel.Name = "PointYlabel";
            this.PointYlabel.Text = "Point size Y";
            // 
            // PointYinput
            // 
            this.PointYinput.DecimalPlaces = 3;
            this.PointYinput.Location = new System.Drawing.Point(100, 152);
            this.PointYinput.Maximum = new decimal(100);
            this.PointYinput.Minimum = new decimal(0.001);
            this.PointYinput.Name = "PointYinput";
            this.PointYinput.Size = new System.Drawing.Size(90, 20);
            this.PointYinput.Value = new decimal(0.1);
            // 
            // Openbutton
            // 
            this.Openbutton.Location = new System.Drawing.Point(12, 184);
            this.Openbutton.Name = "Openbutton";
            this.Openbutton.Size = new System.Drawing.Size(85, 25);
            this.Openbutton.Text = "Open picture";
            this.Openbutton.Click += new System.EventHandler(this.Openbutton_Click);
            // 
            // Engravebutton
            // 
            this.Engravebutton.Location = new System.Drawing.Point(105, 184);
            this.Engravebutton.Name = "Engravebutton";
            this.Engravebutton.Size = new System.Drawing.Size(85, 25);
            this.Engravebutton.Text = "Engrave";
            this.Engravebutton.Click += new System.EventHandler(this.Engravebutton_Click);
            // 
            // Resultlabel
            // 
            this.Resultlabel.AutoSize = true;
            this.Resultlabel.Location = new System.Drawing.Point(12, 218);
            this.Resultlabel.Name = "Resultlabel";
            this.Resultlabel.Text = "No picture loaded";
            // 
            // pictureBox1
            // 
            this.pictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBox1.Location = new System.Drawing.Point(205, 12);
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.Size = new System.Drawing.Size(300, 220);
            this.pictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            // 
            // Form1
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(520, 245);
            this.Controls.Add(this.LaserModelabel);
            this.Controls.Add(this.LaserModeinput);
            this.Controls.Add(this.StartXlabel);
            this.Controls.Add(this.StartXinput);
            this.Controls.Add(this.StartYlabel);
            this.Controls.Add(this.StartYinput);
            this.Controls.Add(this.Feedlabel);
            this.Controls.Add(this.Feedinput);
            this.Controls.Add(this.PointXlabel);
            this.Controls.Add(this.PointXinput);
            this.Controls.Add(this.PointYlabel);
            this.Controls.Add(this.PointYinput);
            this.Controls.Add(this.Openbutton);
            this.Controls.Add(this.Engravebutton);
            this.Controls.Add(this.Resultlabel);
            this.Controls.Add(this.pictureBox1);
            this.Name = "Form1";
            this.Text = "Laserengrave";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        private System.Windows.Forms.Button Openbutton;
        private System.Windows.Forms.Button Engravebutton;
        private System.Windows.Forms.Label Resultlabel;
        private System.Windows.Forms.PictureBox pictureBox1;
        private System.Windows.Forms.Label LaserModelabel;
        private System.Windows.Forms.NumericUpDown LaserModeinput;
        private System.Windows.Forms.Label StartXlabel;
        private System.Windows.Forms.NumericUpDown StartXinput;
        private System.Windows.Forms.Label StartYlabel;
        private System.Windows.Forms.NumericUpDown StartYinput;
        private System.Windows.Forms.Label Feedlabel;
        private System.Windows.Forms.NumericUpDown Feedinput;
        private System.Windows.Forms.Label PointXlabel;
        private System.Windows.Forms.NumericUpDown PointXinput;
        private System.Windows.Forms.Label PointYlabel;
        private System.Windows.Forms.NumericUpDown PointYinput;
    }
}
