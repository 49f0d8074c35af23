using System;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Plugininterface;
using UCCNC;
using Xunit;

public class LaserengraveTests
{
    /// <summary>
    /// The form is read from the plug-in's "myform" member, which Member reaches whether or not it
    /// is public.
    /// </summary>
    static Form Laserform(Entry entry) { return (Form)Hosted.Member(Hosted.Plugin(entry), "myform"); }

    [Fact]
    public void Engrave_sends_the_picture_brightness_row_by_row()
    {
        using (Hosted h = new Hosted())
        {
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".png");
            using (Bitmap picture = new Bitmap(3, 2))
            {
                // The grey background with a black top-left and a white bottom-right pixel gives
                // the rows 0,128,128 and 128,128,255.
                using (Graphics g = Graphics.FromImage(picture)) g.Clear(Color.FromArgb(128, 128, 128));
                picture.SetPixel(0, 0, Color.Black);
                picture.SetPixel(2, 1, Color.White);
                picture.Save(file);
            }
            Form form = Laserform(h.Load("Laserengrave.dll"));
            // Loadpicture is private, so it is invoked by reflection and no file dialog is needed.
            form.GetType().GetMethod("Loadpicture", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { file });
            Hosted.Control<NumericUpDown>(form, "Feedinput").Value = 1500;
            Hosted.Control<Button>(form, "Engravebutton").PerformClick();
            // The file is deleted before the asserts, so a failing assert does not leave it in the
            // temp folder.
            File.Delete(file);

            // The printed brightness is the sum over all six pixels: 0 + 255 + 4 × 128 = 767.
            Assert.Contains("SetPictureData mode 0 start 0 0 feed 1500 point 0.1 0.1 array 3 2 brightness " + (0 + 255 + 4 * 128), h.Printed);
            // Picture holds one byte array per row, top row first.
            Assert.Equal(2, UC100.Picture.Length);
            Assert.Equal(new byte[] { 0, 128, 128 }, UC100.Picture[0]);
            Assert.Equal(new byte[] { 128, 128, 255 }, UC100.Picture[1]);
            Assert.Equal("SetPictureData returned 0", Hosted.Control<Label>(form, "Resultlabel").Text);
        }
    }

    [Fact]
    public void Engrave_without_a_picture_sends_nothing()
    {
        using (Hosted h = new Hosted())
        {
            Form form = Laserform(h.Load("Laserengrave.dll"));
            Hosted.Control<Button>(form, "Engravebutton").PerformClick();
            Assert.DoesNotContain("SetPictureData", h.Printed);
            Assert.Equal("No picture loaded", Hosted.Control<Label>(form, "Resultlabel").Text);
        }
    }
}
