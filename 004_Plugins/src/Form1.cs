using System;
using System.Drawing;
using System.Windows.Forms;
using Plugininterface;

namespace Laserplugin
{
    /// <summary>
    /// Opens a picture and sends it to the controller as laser picture data: one brightness byte
    /// per pixel, one row of bytes per picture row.
    /// </summary>
    public partial class Form1 : Form
    {
        private Entry UC;
        private Bitmap picture;

        public Form1(Entry UC)
        {
            this.UC = UC;
            InitializeComponent();
        }

        private void Openbutton_Click(object sender, EventArgs e)
        {
            OpenFileDialog dialog = new OpenFileDialog();
            dialog.Filter = "Pictures|*.png;*.bmp;*.jpg;*.jpeg;*.gif;*.tif;*.tiff|All files|*.*";
            if (dialog.ShowDialog() == DialogResult.OK)
            {
                Loadpicture(dialog.FileName);
            }
        }

        private void Loadpicture(string filename)
        {
            picture = new Bitmap(filename);
            pictureBox1.Image = picture;
            Resultlabel.Text = picture.Width + " x " + picture.Height + " pixels";
        }

        private void Engravebutton_Click(object sender, EventArgs e)
        {
            if (picture == null)
            {
                Resultlabel.Text = "No picture loaded";
                return;
            }
            // A 200 by 100 picture gives ArrayXsize 200, ArrayYsize 100 and 100 rows of 200 bytes.
            byte[][] brightness = new byte[picture.Height][];
            for (int y = 0; y < picture.Height; y++)
            {
                brightness[y] = new byte[picture.Width];
                for (int x = 0; x < picture.Width; x++)
                {
                    Color c = picture.GetPixel(x, y);
                    brightness[y][x] = (byte)Math.Round(0.299 * c.R + 0.587 * c.G + 0.114 * c.B);
                }
            }
            Entry.LaserPictureData data = new Entry.LaserPictureData();
            data.LaserMode = (int)LaserModeinput.Value;
            data.StartPosX = (double)StartXinput.Value;
            data.StartPosY = (double)StartYinput.Value;
            data.Feed = (double)Feedinput.Value;
            data.PointXsize = (double)PointXinput.Value;
            data.PointYsize = (double)PointYinput.Value;
            data.ArrayXsize = picture.Width;
            data.ArrayYsize = picture.Height;
            Resultlabel.Text = "SetPictureData returned " + UC.SetPictureData(data, brightness);
        }
    }
}
