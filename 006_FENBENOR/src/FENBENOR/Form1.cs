/*
 * Loads a DXF drawing through CInterface, then on Generate copies the form's tool and depth inputs
 * into cif.Settings and hands the selected layer's geometry to Codegen for the chosen operation.
 * It also redraws the preview with a new draw2D each time. cif and codegen live as long as the
 * form, so Generate works on the drawing loaded last, and Save hands the file name to the same
 * Codegen that ran the last Generate. Generate does nothing until a load has filled Layersdata and
 * a layer is selected.
 */
using System;
using System.Drawing;
using System.Globalization;
using System.Threading;
using System.Windows.Forms;

namespace FENBENOR
{
    /// <summary>
    /// Main window: opens a DXF drawing, makes G-code for one layer with the chosen operation,
    /// shows the code and a preview, and saves the code.
    /// </summary>
    public partial class Form1 : Form
    {
        public CInterface cif = new CInterface();
        private Codegen codegen = new Codegen();

        public Form1()
        {
            InitializeComponent();
            // Both combo boxes start on their first item, so their SelectedIndex is never -1 when
            // Generate reads it.
            Operationcombobox.SelectedIndex = 0;
            Directioncombobox.SelectedIndex = 0;
        }

        private void Openbutton_Click(object sender, EventArgs e)
        {
            OpenFileDialog dialog = new OpenFileDialog();
            dialog.Filter = "DXF drawings|*.dxf;*.DXF|All files|*.*";
            if (dialog.ShowDialog() == DialogResult.OK)
            {
                Loaddxf(dialog.FileName);
            }
        }

        public void Loaddxf(string filename)
        {
            cif.mainform = this;
            // The reader's own tolerance; the default 0 would flatten a circle to 3 segments.
            cif.Settings.arctolerance = 0.01;
            cif.LoadDXF(filename);
            Text = "FENBENOR - " + filename;
            // Only select a layer when the combo box holds items after the load; setting
            // SelectedIndex to 0 on an empty list would throw.
            if (Layerscombobox.Items.Count > 0)
            {
                Layerscombobox.SelectedIndex = 0;
            }
        }

        /// <summary>
        /// The operation index is the operationmode that Codegen.Createcode takes: 0 profile cut,
        /// 1 cut on the line, 2 spiral drill, 3 pocket, 4 drill.
        /// </summary>
        private void Generatebutton_Click(object sender, EventArgs e)
        {
            int layerindex = Layerscombobox.SelectedIndex;
            // With no drawing loaded (Layersdata still null) or no layer selected (index -1), the
            // code and the preview stay as they were.
            if (cif.Layersdata == null || layerindex < 0)
            {
                return;
            }
            // The same index also picks Layersdata and drillpoints below, so the combo box order
            // must match both.
            cif.Settings.layernumber = layerindex;
            cif.Settings.layername = Layerscombobox.Text;
            cif.Settings.tooldia = (double)Tooldiainput.Value;
            cif.Settings.tooloverlap = (double)Overlapinput.Value;
            cif.Settings.Operationnumber = Directioncombobox.SelectedIndex;
            double tooldia = cif.Settings.tooldia;
            double startdepth = (double)Startdepthinput.Value;
            double cutdepth = (double)Cutdepthinput.Value;
            double depthperpass = (double)Depthperpassinput.Value;
            double safeZ = (double)SafeZinput.Value;
            double feed = (double)Feedinput.Value;
            double plunge = (double)Plungeinput.Value;
            double spindle = (double)Spindleinput.Value;
            int operation = Operationcombobox.SelectedIndex;

            // G-code takes a dot as its decimal separator, whatever the user's culture.
            CultureInfo culture = Thread.CurrentThread.CurrentCulture;
            Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture;
            // The finally block restores the culture even when generation or drawing throws, so
            // the GUI thread is not left on the invariant culture.
            try
            {
                codegen.mainform = this;
                draw2D screen = new draw2D();
                screen.mainform = this;
                DXFImporter.DXFreader reader = cif.reader;
                // Line widths are in scaled drawing units: with mscale 10000 and a tool diameter
                // of 3, thin is 1000 and toolwidth is 3 * 10000 / 2 = 15000, half the scaled
                // diameter.
                float thin = reader.mscale / 10f;
                float toolwidth = (float)(tooldia * reader.mscale / 2);
                screen.initscreen((int)reader.XMin, (int)reader.XMax, (int)reader.YMin, (int)reader.YMax);
                Clayerdata layer = cif.Layersdata[layerindex];
                // The layer's own geometry is drawn in black before any tool path, so the paths
                // are drawn over it.
                screen.drawclosedpath(layer.Closedpoly, Color.Black, thin, cif.zoom);
                screen.drawopenpath(layer.Openlayer, 0, Color.Black, 1, cif.zoom);

                // Profile and on-line cuts share this branch; only the offset call differs. The
                // tool path is drawn as a half-transparent blue band (alpha 128), with red
                // connecting moves.
                if (operation == 0 || operation == 1)
                {
                    if (operation == 0) cif.createcut(); else cif.createonlinecut();
                    codegen.Createcode(cif.cutpolyarray, startdepth, cutdepth, depthperpass, safeZ, feed, plunge, spindle, operation);
                    screen.drawclosedpath(cif.cutpoly, Color.FromArgb(128, Color.Blue), toolwidth, cif.zoom);
                    screen.drawconnections(cif.cutpoly, Color.Red, thin, cif.zoom);
                }
                else if (operation == 3)
                {
                    // Each pocket path in polylist is drawn separately, then the connecting moves
                    // are drawn across the whole list.
                    cif.createpocket();
                    codegen.Createcode(cif.polylist, startdepth, cutdepth, depthperpass, safeZ, feed, plunge, spindle, operation);
                    foreach (var pocket in cif.polylist)
                    {
                        screen.drawclosedpath(pocket, Color.FromArgb(128, Color.Blue), toolwidth, cif.zoom);
                    }
                    screen.drawpocketconnections(cif.polylist, Color.Red, thin, cif.zoom);
                }
                else
                {
                    // Both drill operations use the reader's drill points for the layer, not its
                    // paths. Every index other than 0, 1, 3 and 4 takes the spiral branch.
                    var drills = reader.drillpoints[layerindex];
                    if (operation == 4)
                    {
                        codegen.Createdrillcode(drills, startdepth, cutdepth, depthperpass, safeZ, feed, plunge, spindle);
                        // Drill marks use the full scaled tool diameter, unlike toolwidth above,
                        // which is half of it.
                        screen.drawdrills(drills, Color.Blue, (float)(tooldia * reader.mscale), cif.zoom);
                    }
                    else
                    {
                        codegen.Createspiraldrillcode(drills, startdepth, cutdepth, depthperpass, safeZ, feed, plunge, spindle, tooldia);
                        screen.drawspiraldrills(drills, Color.Blue, (float)(tooldia * reader.mscale), cif.zoom);
                    }
                }
                // sendimage is reached only if every step above succeeded; an exception leaves the
                // new image unsent.
                screen.drawruler(Color.Green, 1, thin, cif.zoom, reader.XMin, reader.YMin, reader.XMax, reader.YMax);
                screen.sendimage();
            }
            finally
            {
                Thread.CurrentThread.CurrentCulture = culture;
            }
        }

        private void Savebutton_Click(object sender, EventArgs e)
        {
            SaveFileDialog dialog = new SaveFileDialog();
            dialog.Filter = "G-code|*.nc;*.tap;*.txt|All files|*.*";
            if (dialog.ShowDialog() == DialogResult.OK)
            {
                // If Save comes before any Generate, the file name goes to a Codegen that has made
                // no code yet.
                codegen.Savecodetofile(dialog.FileName);
            }
        }
    }
}
