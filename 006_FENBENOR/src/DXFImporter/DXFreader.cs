/*
 * Reads a DXF text file once for each of its layers and turns that layer's LINE, LWPOLYLINE,
 * CIRCLE, ARC, ELLIPSE, TEXT and MTEXT entities into one GraphicsPath, in integer units of
 * 1/mscale of a drawing unit. ReadFromFile first collects the layer names. For each name it
 * reopens the file and walks its code/value pairs through GetLineCouple, handing each entity to a
 * module that reads the entity's group 8 and returns unless it matches checklayername. The text
 * modules share the ts, strlayer and baseline fields, and Drawstring turns each text run into
 * glyph outlines. After each pass, pathtolayerobject flattens the path into the line segments of a
 * layer object and widens the XMax to YMin bounds, while circles and full ellipses are also kept
 * as drill points for that layer.
 */
using System;
using System.IO;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Drawing;
using System.Globalization;
using System.Threading;
using System.Windows.Forms;
using System.Drawing.Drawing2D;
using FENBENOR;

namespace DXFImporter
{
    public class DXFreader
    {
        /// <summary>
        /// Chord tolerance for flattening, in drawing units. Multiplied by mscale and cast to int
        /// it becomes the GDI+ flatness: 0.01 * 10000 = 100 path units.
        /// </summary>
        public double arctolerance = 0.01;
        public Form1 mainform;
        private GraphicsPath gp;
        public GraphicsPath worklayer;
        /// <summary>
        /// Gets one layer object per pass of ReadFromFile, in Layernames order, so index h matches
        /// Layernames[h] and drillpoints[h].
        /// </summary>
        public List<layer> Layersum;//It is complete list of layers
        /// <summary>
        /// Holds one inner list per layer name. CircleModule and EllipseModule fill it with centers
        /// and radii already multiplied by mscale and truncated to int.
        /// </summary>
        public List<List<Drilldatas>> drillpoints;
        private double baseline;
        /// <summary>
        /// Number of decimal digits kept when LINE, LWPOLYLINE and ARC values are rounded, before
        /// they are scaled by mscale.
        /// </summary>
        private int pprec = 6;
        /// <summary>
        /// Font used by texts until an \f code changes it. StyleModule replaces it with a group
        /// 1000 name when a FontFamily of that name can be built.
        /// </summary>
        private string Defaultfontname = "Arial";
        /// <summary>
        /// Drill candidate in path units: the center and radius of a circle, or of a full ellipse
        /// with ratio 1.
        /// </summary>
        public struct Drilldatas
        {
            public int X;
            public int Y;
            public int radius;
            public Drilldatas(int X, int Y, int radius)
            {
                this.X = X;
                this.Y = Y;
                this.radius = radius;
            }
        }
        /// <summary>
        /// Layer name paired with the path built for it in one pass of ReadFromFile.
        /// </summary>
        public struct Layerdatas
        {
            public string Layername;
            public GraphicsPath worklayer;
        }
        /// <summary>
        /// Text state for the entity being read. StringModule resets it, and the parsing codes and
        /// Drawstring change it between runs, so Xtol and Ytol carry the pen position from one run
        /// to the next.
        /// </summary>
        textstruct ts = new textstruct();
        /// <summary>
        /// Outlines of the current text entity. They are rotated as a whole before StringModule
        /// appends them to worklayer.
        /// </summary>
        GraphicsPath strlayer = new GraphicsPath();
        /// <summary>
        /// True while the next run to be drawn is the first of a text line. That run fixes
        /// baseline, and later runs on the same line are shifted relative to it.
        /// </summary>
        private bool setbaseline = true;
        /// <summary>
        /// Bounds of every segment written by pathtolayerobject, in path units. They start at
        /// opposite extremes so that the first point sets all four. ReadFromFile never resets them,
        /// so they keep growing over every layer and every file this instance reads.
        /// </summary>
        public double XMax = -System.Double.MaxValue;
        public double XMin = System.Double.MaxValue;
        public double YMax = -System.Double.MaxValue;
        public double YMin = System.Double.MaxValue;
        /// <summary>
        /// Multiplier from drawing units to the integer path units used in worklayer; for example,
        /// 1.25 becomes 12500.
        /// </summary>
        public int mscale = 10000;

        private double scaleX = 1;
        private double scaleY = 1;
        private double mainScale = 1;
        /// <summary>
        /// Descent plus external leading of the last drawn run. When a \P starts a new line, this
        /// is added to Ytol together with baseline.
        /// </summary>
        private double edescplusextleading;
        private double ebaselinecorr;
        Rectangle highlightedRegion = new Rectangle(0,0,0,0);
       
        /// <summary>
        /// Set by a \P code so that the next drawn run first moves Ytol down one line. It is
        /// cleared once used.
        /// </summary>
        private bool doYtol;
        private double etextheight;
        private System.Drawing.Point startPoint;
        private System.Drawing.Point endPoint;
        private static System.Drawing.Point exPoint;
        
        /// <summary>
        /// Holds entity objects for LINE, LWPOLYLINE and ARC in unscaled coordinates with Y
        /// negated. objectIdentifier holds the matching type and index for each entry.
        /// </summary>
        private ArrayList drawingList;
        private ArrayList objectIdentifier;
        public bool onCanvas;
        private polyline thePolyLine;
        private FileInfo theSourceFile;
        /// <summary>The type name of the entity that a text module reached, for the main loop.</summary>
        private string heldline2;

        public DXFreader()
        {
            startPoint = new Point(0, 0);
            endPoint = new Point(0, 0);
            exPoint = new Point(0, 0);
           
            drawingList = new ArrayList();
            objectIdentifier = new ArrayList();
        }

        public List<string> Layernames;
        private string checklayername;
        public List<Layerdatas> layerdatas;
        /// <summary>
        /// Fills Layernames by scanning raw lines. After each line containing AcDbLayerTableRecord,
        /// it skips one line and takes the next as a name, so a name seen twice is added twice.
        /// Layernames is created before the file is opened, so a file that cannot be opened leaves
        /// it empty and ReadFromFile then makes no passes. Scanning stops at a line equal to EOF or
        /// at the end of the file.
        /// </summary>
        private void GetlayernamesinDXF(string textFile)
        {
            string line = "";
            this.Layernames = new List<string>();
            theSourceFile = new FileInfo(textFile);
            StreamReader theReader = null;
            try
            {
                theReader = theSourceFile.OpenText();
            }
            catch (FileNotFoundException ex)
            {
                MessageBox.Show(ex.FileName + " cannot be found");
                return;
            }
            catch
            {
                MessageBox.Show("An error occured while opening the DXF file");
                return;
            }
            do
            {
                line = theReader.ReadLine();
                if (line == null)
                    break;
                if (line.Contains("AcDbLayerTableRecord"))
                {
                    line = theReader.ReadLine();
                    line = theReader.ReadLine();
                    Layernames.Add(line);
                }
            } while (line != "EOF");
            theReader.DiscardBufferedData();
            theSourceFile = null;
            theReader.Close();
        }
        /// <summary>
        /// Builds the path for every layer by reading the whole file once per layer name, so N
        /// layers cost N full reads. mainform must be set first: its Layerscombobox is cleared here
        /// and gets one item per finished layer. Results go to layerdatas, Layersum and
        /// drillpoints, all in Layernames order.
        /// </summary>
        public void ReadFromFile(string textFile)
        {
            mainform.Layerscombobox.Items.Clear();
            GetlayernamesinDXF(textFile);
            this.drillpoints = new List<List<Drilldatas>>();
            for (int i = 0; i < Layernames.Count; i++)//for each layer have one list in nested list
            {
                drillpoints.Add(new List<Drilldatas>());
            }

            this.worklayer = new GraphicsPath();
            this.layerdatas = new List<Layerdatas>();
            this.Layersum = new List<layer>();
            gp = new GraphicsPath();
            // Each pass sets checklayername, the name every module compares its group 8 against,
            // and a fresh worklayer path that the modules append to.
            for (int h = 0; h < Layernames.Count; h++)
            {
                checklayername = Layernames[h];
                worklayer = new GraphicsPath();
                string line1 = "0";
                string line2 = "0";
                theSourceFile = new FileInfo(textFile);

                StreamReader theReader = null;
                try
                {
                    // The file is reopened for each pass, using the system default code page
                    // unless a byte order mark says otherwise. When opening fails, the layer loop
                    // stops and the layers already done are kept.
                    theReader = new StreamReader(textFile, Encoding.Default, true);
                }
                catch (FileNotFoundException ex)
                {
                    MessageBox.Show(ex.FileName + " cannot be found");
                    break;
                }
                catch
                {
                    MessageBox.Show("An error occured while opening the DXF file");
                    break;
                }
                int count = 0;
                // The pair tested here was read at the end of the previous pass. A module reads
                // its entity's pairs up to its final code. Pairs it leaves are read back here and
                // fall through, including the rest of an entity on another layer after group 8.
                // Only a "0" code followed by a known name starts a module. The loop also ends at
                // the end of a file without an EOF pair.
                do
                {
                    count++;
                    if (line1 == "0" && line2 == "LINE")
                    {
                        LineModule(theReader);
                    }
                    else if (line1 == "0" && line2 == "LWPOLYLINE")
                    {
                        PolylineModule(theReader);
                    }
                    else if (line1 == "0" && line2 == "CIRCLE")
                    {
                        CircleModule(theReader, h);
                    }
                    else if (line1 == "0" && line2 == "ARC")
                    {
                        ArcModule(theReader);
                    }
                    else if (line1 == "0" && line2 == "ELLIPSE")
                    {
                        EllipseModule(theReader, h);
                    }
                    else if (line1 == "0" && line2 == "MTEXT")
                    {
                        StringModule(theReader, true);
                    }
                    else if (line1 == "0" && line2 == "TEXT")
                    {
                        StringModule(theReader, false);
                    }
                    else if (line1 == "0" && line2 == "STYLE")
                    {
                        StyleModule(theReader);
                    }

                    // A text read up to the next entity hands its "0" pair back here.
                    if (heldline2 == null)
                        GetLineCouple(theReader, out line1, out line2);
                    else
                    {
                        line1 = "0";
                        line2 = heldline2;
                        heldline2 = null;
                    }
                } while (line2 != "EOF" && line2 != null);

                theReader.DiscardBufferedData();
                theSourceFile = null;
                theReader.Close();
                // The finished path is stored with its name and converted to a layer object.
                // pathtolayerobject flattens this same path object, so the layerdatas entry ends
                // up holding the flattened path too.
                Layerdatas temp;
                temp.Layername = Layernames[h];
                temp.worklayer = worklayer;
                layerdatas.Add(temp);
                layer templayerobject = new layer();
                pathtolayerobject(temp,out templayerobject);
                Layersum.Add(templayerobject);
                mainform.Layerscombobox.Items.Add(temp.Layername);
                
            }
            
        }
        public void getsorted()
        {
        }
        void GetLineCouple(StreamReader theReader, out string line1, out string line2)
        {
                System.Globalization.CultureInfo myCI = Thread.CurrentThread.CurrentCulture;
                string decimalSeparator = myCI.NumberFormat.CurrencyDecimalSeparator;

                line1 = line2 = "";
                if (theReader == null)
                    return;
                line1 = theReader.ReadLine();
                if (line1 != null)
                {
                    line1 = line1.Trim();
                    line1 = line1.Replace('.', decimalSeparator[0]);
                }
                line2 = theReader.ReadLine();
                int groupcode;
                if (line2 != null)
                {
                    line2 = line2.Trim();
                    // Only numbers take the culture's separator: the names and texts read here
                    // (codes below 10, and 1000) keep their dots.
                    if (int.TryParse(line1, out groupcode) && groupcode >= 10 && groupcode < 1000)
                        line2 = line2.Replace('.', decimalSeparator[0]);
                }
        }
        /// <summary>
        /// Reads pairs up to and including the first group 8 and returns its value. Any pairs of
        /// the entity before group 8 are consumed, and the caller's next read is the pair after it.
        /// </summary>
        string Getlayername(StreamReader reader)//to get the layer name of current entity
        {
            string tline1 = "";
            string tline2 = "";
            do
            {
                GetLineCouple(reader, out tline1, out tline2);
            }
            while (tline1 != "8");
            return tline2;
        }
        /// <summary>
        /// Reads a LINE of the current layer up to its group 21, so its 10, 20 and 11 must come
        /// before 21 to be used; missing values stay 0. The segment goes to worklayer in path
        /// units, and a Line object in unscaled units with Y negated goes to drawingList.
        /// </summary>
        private void LineModule(StreamReader reader)
        {
            string templayername = "";
            string line1 = "0";
            string line2 = "0";
            double x1 = 0;
            double y1 = 0;
            double x2 = 0;
            double y2 = 0;
            templayername = Getlayername(reader);
            if (templayername != checklayername)
                return;
            do
            {
                GetLineCouple(reader, out line1, out line2);

                //Get the x1 and y1 points
                if (line1 == "10")
                {
                    // Example: 1.23456789 rounds to 1.234568, which with mscale 10000 later
                    // truncates to 12345.
                    x1 = System.Math.Round(System.Convert.ToDouble(line2), pprec);
                }

                if (line1 == "20")
                {
                    y1 = System.Math.Round(System.Convert.ToDouble(line2), pprec);
                }
                if (line1 == "11")
                {
                    x2 = System.Math.Round(System.Convert.ToDouble(line2), pprec);
                }
                if (line1 == "21")
                {
                    y2 = System.Math.Round(System.Convert.ToDouble(line2), pprec);
                }
            }
            while (line1 != "21");
            worklayer.AddLine((int)(x1 * mscale), (int)(y1 * mscale), (int)(x2 * mscale), (int)(y2 * mscale));
            // Closing all figures makes this segment its own figure, so the next AddLine does not
            // connect to it.
            worklayer.CloseAllFigures();

            mainScale = Math.Min(scaleX, scaleY);


            // The Line object keeps only the integer part of each coordinate, so 1.9 becomes 1.
            int currentObject = drawingList.Add(
                new Line(
                new Point((int)x1, -(int)y1),
                new Point((int)x2, -(int)y2),
                Color.White,
                1));
            objectIdentifier.Add(new DrawingObject((int)DrawingObject.objectType.line, currentObject));

        }
        /// <summary>
        /// Takes the font name from an \f code body such as name|b1: the part before the first pipe
        /// becomes ts.fontname. A body without a pipe leaves the font unchanged.
        /// </summary>
        void SetnewFont(string fontstr)
        {
            StringBuilder fontname = new StringBuilder();
            fontname.Append(fontstr);
            StringBuilder classtype = new StringBuilder();
            classtype.Append(fontstr);
            int findpipeposition = fontname.ToString().IndexOf("|");
            if (findpipeposition != -1)
            {
                fontname.Remove(findpipeposition, fontname.Length - findpipeposition);
                ts.fontname = fontname.ToString();
                classtype.Remove(0, findpipeposition);
            }
        }
        /// <summary>
        /// Looks through at most 30 pairs of a STYLE entry for a group 1000, and the first one
        /// found ends the search. No layer check is made, so a STYLE changes the default font in
        /// whichever pass reads it. If no FontFamily can be built from the name, the exception is
        /// swallowed and the default stays as it was.
        /// </summary>
        void StyleModule(StreamReader reader)
        {
            string tline1 = "0";
            string tline2 = "0";
                int trycount = 0;
                do
                {
                    trycount++;
                    GetLineCouple(reader, out tline1, out tline2);
                    if (tline1 == "1000")
                    {
                        try
                        {
                            FontFamily newfont = new FontFamily(tline2);
                            Defaultfontname = tline2;
                        }
                        catch (Exception) { }
                    }
                    // Returns after the 30th pair, so a STYLE without group 1000 stops here
                    // instead of reaching a later entity's 1000.
                    if (trycount > 29)
                        return;
                }
                while (tline1 != "1000");
                    
        }
        /// <summary>
        /// Reads a TEXT (mtext false) or MTEXT entity of the current layer, draws its string into
        /// strlayer, then adds strlayer to worklayer. The string is split on backslash codes: plain
        /// runs go to Drawstring, \f changes the font, \P starts a new line, \U+ inserts a
        /// character and \H sets the height. Any other code is dropped up to its semicolon. The
        /// whole result is then rotated about the insertion point.
        /// </summary>
        void StringModule(StreamReader reader, bool mtext)
        {
            
            string templayername = Getlayername(reader);
            if (templayername != checklayername)
                return;
            // Every text state field starts over for each entity, so fonts, heights and pen
            // offsets do not carry from one text to the next; only Defaultfontname does.
            this.strlayer = new GraphicsPath();
            doYtol = false;
            edescplusextleading = 0;
            ts = new textstruct();
            ts.text = "";
            ts.fontname = Defaultfontname;
            ts.Isbold = false;
            ts.Isitalic = false;
            ts.Isnewline = false;
            ts.oriX = 0;
            ts.oriY = 0;
            ts.Xtol = 0;
            ts.Ytol = 0;
            ts.rotangleXcomponent = null;
            ts.rotangleYcomponent = null;
            ts.rotationangle = null;
            baseline = 0;
            setbaseline = true;
            string line1 = "0";
            string line2 = "0";
            string text = "heyyy you!";
            List<string> chararray=new List<string>();

                #region tryloop
                // Reading stops after group 44 or 51, or at the next entity when neither is there.
                // Later codes of the entity go back to the main loop.
                string chunks = "";
                do
                {
                    GetLineCouple(reader, out line1, out line2);
                    
                    if (line1 == "3")
                    {
                        // A long MTEXT comes in group 3 chunks before its last part in group 1.
                        chunks += line2;
                    }
                    if (line1 == "1")
                    {
                        text = chunks + line2;
                    }
                    if (line1 == "10")
                    {
                        ts.oriX = Convert.ToDouble(line2);
                    }
                    if (line1 == "20")
                    {
                        ts.oriY = -Convert.ToDouble(line2);
                    }
                    if (line1 == "40")
                    {
                        ts.textheight = Convert.ToDouble(line2) * 1.38;
                    }
                    if (line1 == "44")
                    {
                        ts.spacing = System.Convert.ToDouble(line2);
                    }
                    // In a TEXT, 11 and 21 are its alignment point, not a direction.
                    if (line1 == "11" && mtext)
                    {
                        //mtext absolute x-axis and y-axis points
                        ts.rotangleXcomponent = Convert.ToDouble(line2);
                        ts.rotationangle = null;
                    }
                    if (line1 == "21" && mtext)
                    {
                        ts.rotangleYcomponent = Convert.ToDouble(line2);
                        ts.rotationangle = null;
                    }
                    if (line1 == "50")
                    {
                        //text angle, in degrees for a TEXT and in radians for an MTEXT
                        ts.rotationangle = mtext ? Convert.ToDouble(line2) * 180 / Math.PI : Convert.ToDouble(line2);
                        ts.rotangleXcomponent = null;
                        ts.rotangleYcomponent = null;
                    }


                } while (line1 != "44" && line1 != "51" && line1 != "0");
                if (line1 == "0")
                    heldline2 = line2;
                #endregion
                List<string> textarray = new List<string>();
                #region parse
                StringBuilder texto = new StringBuilder();
                StringBuilder value = new StringBuilder();
                texto.Append(text);
                int findslash;
                int findcolon;
                string fontclass = "";
                // Outer braces around the whole text are removed. The same check at the top of the
                // loop removes them again whenever what is left is wrapped in them.
                if (texto[0] == '{' && texto[texto.Length - 1] == '}')
                {
                    texto.Remove(0, 1);
                    texto.Remove(texto.Length - 1, 1);
                }
                // An escaped opening brace is dropped and an escaped closing brace becomes a plain
                // one, so the backslashes of these escapes are not taken as codes below.
                texto = texto.Replace("\\{", "");
                texto = texto.Replace("\\}", "}");
                // Each pass takes one piece from the front of texto: either a plain run up to the
                // next backslash, or one code. A code is only read when its backslash is the first
                // character, because any text before it is drawn and removed first.
                while (texto.Length != 0)
                {
                    if (texto[0] == '{' && texto[texto.Length - 1] == '}')
                    {
                        texto.Remove(0, 1);
                        texto.Remove(texto.Length - 1, 1);
                    }
                    fontclass = "";
                    ts.text = "";
                    findslash = texto.ToString().IndexOf(@"\");
                    if (findslash != -1)
                    {
                        // Example: "ab\Pcd" draws "ab" here and leaves "\Pcd" for the next pass.
                        if (findslash != 0)
                        {
                            value = new StringBuilder();
                            value.Append(texto.ToString());
                            value.Remove(findslash, (value.Length - findslash));
                            ts.text = value.ToString();
                            texto.Remove(0, findslash);
                            if (ts.text != "")
                                Drawstring();
                        }
                 
                        else if(texto[findslash+1]=='f')
                        {
                            // For \fname;text, everything from the backslash through the first
                            // semicolon is removed and the name between goes to SetnewFont. The
                            // text up to the next backslash is then drawn at once in the new font.
                            findcolon = texto.ToString().IndexOf(";");
                            value = new StringBuilder();
                            value.Append(texto.ToString());
                            value.Remove(findcolon, (value.Length - findcolon));
                            value.Remove(0, findslash + 2);
                            texto.Remove(findslash, findcolon + 1);
                            fontclass = value.ToString();
                            SetnewFont(fontclass);
                            findslash = texto.ToString().IndexOf(@"\");
                            if (findslash != -1)
                            {
                                value = new StringBuilder();
                                value.Append(texto.ToString());
                                value.Remove(findslash, (value.Length - findslash));
                                ts.text = value.ToString();
                                texto.Remove(0, findslash);
                            }
                            else
                            {
                                ts.text = texto.ToString();
                                texto.Remove(0, texto.Length);
                            }
                            if (ts.text != "")
                                Drawstring();
                        }
                        else if (texto[findslash + 1] == 'P')
                        {
                            // A paragraph break: the pen returns to the left edge, the next drawn
                            // run moves down a line, and that run sets a new baseline.
                            doYtol = true;
                            ts.Xtol = 0;
                           
                            texto.Remove(findslash, (findslash+2));
                            setbaseline = true;
                        }
                        else if (texto[findslash + 1] == 'U')
                        {
                            
                            // For \U+XXXX, the two-character code is removed, the first remaining
                            // character is skipped and the next four are read as hex. Those five
                            // characters are then replaced by that character, so "\U+0041b"
                            // becomes "Ab". If parsing fails, the rest stays as plain text.
                            texto.Remove(findslash, (findslash + 2));
                            string aux = "";
                            try
                            {
                                for (int i = 1; i < 5; i++)
                                {
                                    aux = aux + texto[i];
                                }
                                int chart = int.Parse(aux, System.Globalization.NumberStyles.HexNumber);
                                texto.Remove(0, 5);
                                string textaux = texto.ToString();
                                texto = new StringBuilder();
                                texto.Append((char)chart);
                                texto.Append(textaux);
                            }
                            catch (Exception) { }
                                
                        }
                        else if (texto[findslash + 1] == 'H')
                        {
                            
                            // For \H, the digits, dots and commas after the code form the value,
                            // and an x right after them makes it a factor. "\H2x;" doubles the
                            // height, while "\H3;" sets it to 3 drawing units without the 1.38
                            // applied to group 40. If the value cannot be parsed, the height
                            // stays. Everything through the first semicolon is then removed.
                            texto.Remove(findslash, (findslash + 2));
                            bool continuar = false;
                            int contador = 0;
                            string aux = "";
                            double cantidad = -1;
                            bool isfactor = false;
                            while (!continuar)
                            {
                                char externo = texto[contador];
                                if (Char.IsNumber(externo) || externo == '.' || externo == ',')
                                {
                                    aux = aux + externo;
                                }
                                else
                                {
                                    continuar = true;
                                    externo = texto[contador];
                                    if (externo == 'x')
                                        isfactor = true;
                                }
                                contador = contador + 1;
                            }
                            try
                            {
                                cantidad = Convert.ToDouble(aux);
                            }
                            catch (Exception) { }
                            if (cantidad != -1)
                            {
                                if (isfactor)
                                {
                                    ts.textheight = ts.textheight * cantidad;
                                }
                                else
                                {
                                    ts.textheight = cantidad;
                                }
                            }
                            findcolon = texto.ToString().IndexOf(";");
                            texto.Remove(0, (findcolon + 1));
                        }
                        else
                        {
                            // Any other code is removed through the first semicolon. With no
                            // semicolon left, findcolon becomes texto.Length - 1 and, since the
                            // backslash is at index 0, the whole rest is removed.
                            findcolon = texto.ToString().IndexOf(";");
                            if (findcolon == -1)
                                findcolon = texto.Length - findslash - 1;
                            texto.Remove(findslash, (findcolon + 1));

                        }
                    }

                    else
                    {
                        ts.text = texto.ToString();
                        texto.Remove(0, texto.Length);
                        if (ts.text!="")
                            Drawstring();
                    }
                }
                #endregion
                #region parse param
                // An MTEXT direction vector from groups 11 and 21 takes the place of group 50, and
                // a missing component counts as 0. Its angle in degrees is atan(Y/X), plus 180
                // when X is negative. So (1, 1) gives 45, (-1, -1) gives 225, and (0, 1) gives 90
                // because Y/X is positive infinity.
                if (ts.rotangleXcomponent != null || ts.rotangleYcomponent != null)
                {
                    if (ts.rotangleXcomponent == null)
                    {
                        ts.rotangleXcomponent = 0;
                    }
                    if (ts.rotangleYcomponent == null)
                    {
                        ts.rotangleYcomponent = 0;
                    }
                    double TooX = (double)ts.rotangleXcomponent;
                    double TooY = (double)ts.rotangleYcomponent;
                    double addnum = 0;
                    if (TooX < 0 && TooY >= 0)
                    {
                        addnum = 180;
                    }
                    else if (TooX < 0 && TooY < 0)
                    {
                        addnum = 180;
                    }
                    else if (TooX >= 0 && TooY >= 0)
                    {
                        addnum = 0;
                    }
                    ts.rotationangle = TooY / TooX;
                    ts.rotationangle = Math.Atan((double)ts.rotationangle) * 180 / Math.PI;
                    ts.rotationangle = addnum + ts.rotationangle;
                    // The rotation turns the whole entity about its insertion point in path units;
                    // -oriY undoes the sign flip stored in ts.oriY.
                    Matrix rotatething = new Matrix();
                    rotatething.RotateAt((float)ts.rotationangle, new PointF((float)(ts.oriX * mscale), (float)(-ts.oriY * mscale)));
                    strlayer.Transform(rotatething);
                }
                else if (ts.rotationangle != null)
                {

                    Matrix rotatething = new Matrix();
                    rotatething.RotateAt((float)ts.rotationangle, new PointF((float)(ts.oriX * mscale), (float)(-ts.oriY * mscale)));
                    strlayer.Transform(rotatething);
                    
                }
                #endregion

                // Appended without connecting, so the text does not join earlier figures in
                // worklayer.
                worklayer.AddPath(strlayer, false);

        }
        /// <summary>
        /// Draws ts.text as glyph outlines and appends them to strlayer at the pen position, which
        /// is the insertion point moved right by Xtol and down by Ytol; it then advances Xtol past
        /// the run. The run's ink box is placed with its top left at the pen, so leading spaces add
        /// no offset. Runs after the first on a line are shifted by the difference between their
        /// Baselinefromtop and the line's baseline.
        /// </summary>
        void Drawstring()
        {
            FontFamily flexfont = new FontFamily(ts.fontname);
            int fstyle = 0;

            if (ts.Isitalic)
                fstyle += (int)FontStyle.Italic;
            if (ts.Isbold)
                fstyle += (int)FontStyle.Bold;
            if (ts.Isnewline)
                etextheight = 0;

            GraphicsPath tgp = new GraphicsPath();
            GraphicsPath gp1 = new GraphicsPath();
            // Em size in path units: a height of 2.5 gives 25000.
            int ms = (int)(ts.textheight * mscale);
            int Fonttotop = flexfont.GetCellDescent((FontStyle)fstyle);
            int Fonttobottom = flexfont.GetCellAscent((FontStyle)fstyle);
            int tempHeight = flexfont.GetEmHeight((FontStyle)fstyle);
            Point e = new Point(0, 0);
            Point secondpoint = new Point((int)(ts.oriX * mscale), (int)(ts.oriY * mscale));
            StringFormat tf = StringFormat.GenericDefault;
            // Glyph outlines have Y growing downward; this matrix flips them into the Y-up space
            // of the drawing.
            Matrix gpmatrix = new Matrix(1, 0, 0, -1, 0, 0);
            Matrix ypmatrix = new Matrix();
            // The space width is measured with a font at one hundredth of the size and then
            // multiplied by 100. For ms 25000, that font is 250 pixels.
            int ss = ms / 100;
            Font flexfontvar = new Font(flexfont, ms, (FontStyle)fstyle, GraphicsUnit.Pixel);
            FontInfo flexfontinfovar = new FontInfo(flexfontvar);
            Font flexfont2 = new Font(flexfont, (float)ss, (FontStyle)fstyle, GraphicsUnit.Pixel);
            int thespaces = TextRenderer.MeasureText(" ", flexfont2).Width * 100;

            tgp.AddString(ts.text, flexfont, fstyle, ms, e, tf);
            // Closing every figure sets the close flag on each figure's last point. The segment
            // loop below relies on that flag to join back to the figure start instead of reading
            // the point after the end.
            tgp.CloseAllFigures();
            tgp.Transform(gpmatrix);
            tgp.Transform(ypmatrix);
            double flatness = arctolerance * mscale;
            // The glyph curves are flattened into straight segments, with a flatness of
            // arctolerance * mscale cast to int.
            tgp.Flatten(new Matrix(), (float)(int)flatness);
            PointF focuspoint=new PointF();
            
            double maxy = double.MinValue;
            double minx = double.MaxValue;
            double maxx = double.MinValue;
            double miny = double.MaxValue;
            int? lengthoftext = null;
            // When reading PathPoints throws, as it can for a path with no points such as a run of
            // spaces, the pen only moves right by one space width per character.
            try
            {
                lengthoftext = tgp.PathPoints.Length;
            }
            catch (Exception)
            {
                if (ts.text != "")
                {
                    for (int i = 0; i < ts.text.Length; i++)
                        ts.Xtol = ts.Xtol + thespaces;
                }
            }
            if (lengthoftext != null)
            {
                int pointlength = tgp.PathPoints.Length;
                PointF[] Pointarray = tgp.PathPoints;
                byte[] bytearray = tgp.PathTypes;
                // Copies the flattened outline into gp1 as line segments while taking its bounding
                // box. A point of type 0 starts a figure and is kept as focuspoint. A type above
                // 128 carries the close flag, so a segment back to focuspoint closes the figure.
                // Any other point is joined to the next one.
                for (int k = 0; k < pointlength; k++)
                {
                    if (Pointarray[k].X > maxx)
                        maxx = Pointarray[k].X;
                    if (Pointarray[k].X < minx)
                        minx = Pointarray[k].X;
                    if (Pointarray[k].Y > maxy)
                        maxy = Pointarray[k].Y;
                    if (Pointarray[k].Y < miny)
                        miny = Pointarray[k].Y;
                    if (bytearray[k] == 0)
                    {
                        focuspoint.X = Pointarray[k].X;
                        focuspoint.Y = Pointarray[k].Y;
                    }
                    if (bytearray[k] > 128)
                    {
                        gp1.AddLine(Pointarray[k].X, Pointarray[k].Y, focuspoint.X, focuspoint.Y);
                        gp1.CloseAllFigures();
                    }
                    else
                    {
                        gp1.AddLine(Pointarray[k].X, Pointarray[k].Y, Pointarray[k + 1].X, Pointarray[k + 1].Y);
                    }
                }
                ypmatrix = new Matrix();
                // Moves the ink box so that its lower left corner sits at the origin.
                ypmatrix.Translate((float)-minx, (float)-miny);
                gp1.Transform(ypmatrix);

                // After a \P, the first run moves down by the previous line's baseline plus that
                // run's descent and external leading.
                if (doYtol)
                {

                    ts.Ytol = ts.Ytol + baseline + edescplusextleading;
                    doYtol = false;
                }

                // Size of the moved outline: maxx is the ink width used to advance the pen, and
                // maxy lets the top edge be put at y 0 below.
                PointF[] newpoints = gp1.PathPoints;
                maxy = double.MinValue;
                maxx = double.MinValue;
                for (int i = 0; i < newpoints.Length; i++)
                {
                    if (newpoints[i].Y > maxy)
                    {
                        maxy = newpoints[i].Y;
                    }
                    if (newpoints[i].X > maxx)
                    {
                        maxx = newpoints[i].X;
                    }


                }
                // The top of the ink box goes to the insertion point, with -secondpoint.Y turning
                // the negated oriY back into the drawing's Y. Ytol then moves it down and Xtol
                // moves it right.
                ypmatrix = new Matrix();
                ypmatrix.Translate(0, (float)-maxy);
                gp1.Transform( ypmatrix);
                ypmatrix = new Matrix();
                ypmatrix.Translate(secondpoint.X, -secondpoint.Y);
                gp1.Transform(ypmatrix);
                ypmatrix = new Matrix();
                ypmatrix.Translate(0, -(float)ts.Ytol);
                gp1.Transform(ypmatrix);
                ypmatrix = new Matrix();
                ypmatrix.Translate((float)ts.Xtol, 0);
                gp1.Transform(ypmatrix);
                // The first run of a line stores ebaselinecorr. Later runs are shifted by their
                // Baselinefromtop minus the line's baseline, so runs of different sizes on one
                // line are offset by that difference.
                if (setbaseline)
                    ebaselinecorr = (flexfontinfovar.Baselinefromtop - secondpoint.Y) + ts.Ytol;
                if (!setbaseline)
                {
                    
                    double translateoff = flexfontinfovar.Baselinefromtop - baseline;
                    ypmatrix = new Matrix();
                    ypmatrix.Translate(0, (float)translateoff);
                    gp1.Transform(ypmatrix);
                }
                strlayer.AddPath(gp1,false);
                
                // Trailing spaces leave no ink, so they are counted back from the end, not
                // counting index 0: "ab  " gives 2.
                int lastspaces=0;
                if (ts.text[ts.text.Length - 1] == ' ')
                {
                    for (int i = ts.text.Length - 1; i > 0; i--)
                    {
                        if (ts.text[i] != ' ')
                            break;
                        else
                            lastspaces++;
                    }
                }
                // The pen advances by the ink width, plus a gap of a sixth of the em size, plus
                // three fifths of the trailing spaces' width. For ms 25000 the gap is about 4167;
                // with thespaces 700 and two trailing spaces, the integer term adds 1400 * 3 / 5 =
                // 840.
                ts.Xtol = ts.Xtol + maxx + (ts.textheight*mscale/2)/3;
                ts.Xtol = ts.Xtol + ((lastspaces * thespaces) * 3 / 5);
                
                etextheight = ts.textheight;
                // Kept for the next \P: this run's descent and leading and, when it began the
                // line, its Baselinefromtop as the line's baseline.
                edescplusextleading = flexfontinfovar.DescentPixels + flexfontinfovar.ExternalLeadingPixels;
                if (setbaseline)
                    baseline = flexfontinfovar.Baselinefromtop;
                setbaseline = false;
            }
        }
        /// <summary>
        /// Reads an LWPOLYLINE of the current layer and adds each of its edges to worklayer as a
        /// separate two-point figure.
        /// </summary>
        void PolylineModule(StreamReader reader)

        {
            string templayername = "";
            string line1 = "0";
            string line2 = "0";

            double lwx = 0, lwy = 0;
            this.thePolyLine = new polyline(Color.White, 1);
            int currentObject = drawingList.Add(thePolyLine);
            objectIdentifier.Add(new DrawingObject((int)DrawingObject.objectType.polyline, currentObject));

            // vertices starts at 1, so without a group 90 reading stops after the first vertex.
            int count = 0, vertices = 1, closedflag = 0;
            List<int> xs = new List<int>();
            List<int> ys = new List<int>();

            templayername = Getlayername(reader);
            if (templayername != checklayername)
                return;

            do
            {
                GetLineCouple(reader, out line1, out line2);
                if (line1 == "90")
                {
                    vertices = Convert.ToInt32(line2);
                }

                if (line1 == "70")
                {
                    closedflag = Convert.ToInt32(line2);
                }

                if (line1 == "10")
                {
                    lwx = System.Math.Round(Convert.ToDouble(line2), pprec);
                }
                if (line1 == "20")
                {
                    // A vertex is stored when its group 20 arrives, so each 10 must come before
                    // its 20. Reading ends when the count from group 90 is reached. For example, 3
                    // vertices give two segments, plus a closing one when the closed bit is set.
                    lwy = System.Math.Round(Convert.ToDouble(line2), pprec);
                    xs.Add((int)(lwx * mscale));
                    ys.Add((int)(lwy * mscale));
                    count++;
                }

            } while (count < vertices);

            //counter to know where the current polyline first is
            int startlinex = 0;
            // startlinex becomes the index this polyline's first point will have in worklayer.
            // PathPoints is only read when points exist, since an empty path has none to read.
            if (worklayer.PointCount != 0)
                startlinex = worklayer.PathPoints.Length;
            // Closing any open figure and starting a new one keeps the first segment from joining
            // the previous entity.
            worklayer.CloseAllFigures();
            worklayer.StartFigure();
            for (int i = 1; i < vertices; i++)
            {
                worklayer.AddLine(xs[i - 1], ys[i - 1], xs[i], ys[i]);
                // Each segment is closed as its own figure, so consecutive segments share end
                // points but are not joined into one figure.
                worklayer.CloseAllFigures();

            }
            // Bit 1 of group 70 (closed) adds the closing segment.
            if ((closedflag & 1) == 1)
            {
                // The closing segment is only added when the last point differs from the first
                // vertex, so a polyline whose last vertex repeats its first gets no zero-length
                // segment.
                if (worklayer.PathPoints[worklayer.PathPoints.Length - 1].X != worklayer.PathPoints[startlinex].X ||
                    worklayer.PathPoints[worklayer.PathPoints.Length - 1].Y != worklayer.PathPoints[startlinex].Y)
                {
                    worklayer.AddLine(worklayer.PathPoints[worklayer.PathPoints.Length - 1].X, worklayer.PathPoints[worklayer.PathPoints.Length - 1].Y, worklayer.PathPoints[startlinex].X, worklayer.PathPoints[startlinex].Y);
                    worklayer.CloseAllFigures();
                }
            }

            this.mainScale = Math.Min(scaleX, scaleY);

        }
        /// <summary>
        /// Reads a CIRCLE of the current layer up to its group 40, so the center groups 10 and 20
        /// must come first. Unlike LINE and ARC, its values are not rounded. The circle is added as
        /// a full arc and also stored as a drill point for layer layernum.
        /// </summary>
        void CircleModule(StreamReader reader, int layernum)
        {
            string templayername = "";
            string line1 = "0";
            string line2 = "0";
            double x1 = 0;
            double y1 = 0;
            double rad = 0;
            templayername = this.Getlayername(reader);
            if (templayername != checklayername)
                return;
            do
            {
                GetLineCouple(reader, out line1, out line2);
                if (line1 == "10")
                {
                    x1 = Convert.ToDouble(line2);
                }


                if (line1 == "20")
                {
                    y1 = Convert.ToDouble(line2);
                }

                if (line1 == "40")
                {
                    rad = Convert.ToDouble(line2);
                }

            }
            while (line1 != "40");
            x1 *= mscale;
            y1 *= mscale;
            rad *= mscale;


            // Example: center (1, 2) with radius 0.5 gives the square 5000, 15000, 10000, 10000
            // and a 360 degree sweep.
            worklayer.AddArc((int)(x1 - rad), (int)(y1 - rad), (int)(2 * rad), (int)(2 * rad), 0, 360);
            // Closed, so that the next line or arc does not join it.
            worklayer.CloseFigure();
            drillpoints[layernum].Add(new Drilldatas((int)x1, (int)y1, (int)rad));


        }
        /// <summary>
        /// Reads an ARC of the current layer up to its group 51, so 10, 20, 40 and 50 must come
        /// earlier. An arc object in unscaled units with Y negated goes to drawingList, and the arc
        /// itself goes to worklayer in path units.
        /// </summary>
        void ArcModule(StreamReader reader)
        {

            string templayername = "";
            string line1 = "0";
            string line2 = "0";
            double x1 = 0;
            double y1 = 0;
            double rad = 0;
            double startangle = 0;
            double stopangle = 0;
            templayername = this.Getlayername(reader);
            if (templayername != checklayername)
                return;
            do
            {
                GetLineCouple(reader, out line1, out line2);
                if (line1 == "10")
                    x1 = System.Math.Round(System.Convert.ToDouble(line2), pprec);

                if (line1 == "20")
                    y1 = System.Math.Round(System.Convert.ToDouble(line2), pprec);

                if (line1 == "40")
                    rad = System.Math.Round(System.Convert.ToDouble(line2), pprec);

                if (line1 == "50")
                    startangle = System.Math.Round(System.Convert.ToDouble(line2), pprec);

                if (line1 == "51")
                    stopangle = System.Math.Round(System.Convert.ToDouble(line2), pprec);

            } while (line1 != "51");



            this.mainScale = Math.Min(scaleX, scaleY);


            int currentObject = drawingList.Add(new arc(new Point((int)x1, -(int)y1), rad, startangle, stopangle, Color.White, Color.Red, 1));
            objectIdentifier.Add(new DrawingObject((int)DrawingObject.objectType.arc, currentObject));


            x1 *= mscale;
            y1 *= mscale;
            rad *= mscale;



            // The sweep runs from the start angle to the end angle, in degrees. 30 to 90 gives 60,
            // while 350 to 10 crosses zero and gives 360 + (10 - 350) = 20. GDI+ sweeps from +X
            // toward +Y, which in these Y-up drawing coordinates is counterclockwise.
            if (startangle > stopangle)
                worklayer.AddArc((int)(x1 - rad), (int)(y1 - rad), (int)(2 * rad), (int)(2 * rad), (float)startangle, 360 + (float)(stopangle - startangle));
            if (startangle <= stopangle)
                worklayer.AddArc((int)(x1 - rad), (int)(y1 - rad), (int)(2 * rad), (int)(2 * rad), (float)startangle, (float)(0 + (stopangle - startangle)));

            worklayer.CloseFigure();

        }
        /// <summary>
        /// Reads an ELLIPSE of the current layer up to its group 42, so the other groups must come
        /// earlier. Group 41 lands in rot and group 42 in major, both in radians; 11 and 21 give
        /// the axis vector and 40 gives the ratio. The ellipse is built in an axis-aligned box
        /// around the center, then rotated and added to worklayer.
        /// </summary>
        void EllipseModule(StreamReader reader, int layernum)
        {


            string templayername = "";
            string line1 = "0";
            string line2 = "0";
            double x = 0;
            double y = 0;
            double major = 0;
            double minor = 0;
            double rot = 0;
            double cx = 0;
            double cy = 0;
            double ratio = 0;
            templayername = this.Getlayername(reader);
            if (templayername != checklayername)
                return;
            do
            {
                GetLineCouple(reader, out line1, out line2);

                if (line1 == "10")
                    x = System.Convert.ToDouble(line2);
                if (line1 == "20")
                    y = System.Convert.ToDouble(line2);
                if (line1 == "11")
                    cx = System.Convert.ToDouble(line2);
                if (line1 == "21")
                    cy = System.Convert.ToDouble(line2);
                if (line1 == "40")
                    ratio = System.Convert.ToDouble(line2);
                if (line1 == "41")
                    rot = System.Convert.ToDouble(line2);
                if (line1 == "42")
                    major = System.Convert.ToDouble(line2);
            }
            while (line1 != "42");


            //Major Adjustments to make to begin import

            double t2 = rot - major;
            // t2, the sweep in degrees, is group 42 minus group 41: 0 and 2π give 360.
            t2 *= (180 / System.Math.PI);
            t2 *= -1;
            rot *= (180 / System.Math.PI);
            double tt = cx;
            double ty = cy;
            cx = System.Math.Abs(cx);
            cy = System.Math.Abs(cy);
            cx *= mscale;
            cy *= mscale;

            // When |X| of the axis vector is larger, the vector's length becomes the half-width;
            // otherwise it becomes the half-height. The other half-size is that length times the
            // ratio, and the start angle is offset by 180 or 90 degrees to match. Example: axis
            // (2, 0) with ratio 0.5 gives minor 20000 and major 10000, a box 40000 wide and 20000
            // high.
            if (cx > cy)
            {

                minor = System.Math.Pow(cx, 2) + System.Math.Pow(cy, 2);
                minor = System.Math.Sqrt(minor);
                major = minor * ratio;
                rot += 180;
            }

            else
            {

                major = System.Math.Pow(cx, 2) + System.Math.Pow(cy, 2);
                major = System.Math.Sqrt(major);
                minor = major * ratio;
                rot += 90;
            }

            mainScale = Math.Min(scaleX, scaleY);


            x *= mscale;
            y *= mscale;

            GraphicsPath gp1 = new GraphicsPath();

            // Here minor is the half-width and major the half-height of the box, whichever of them
            // is longer.
            gp1.AddArc((int)(x - minor), (int)(y - major), (int)(2 * minor), (int)(2 * major), (float)rot, (float)t2);

            // The axis angle comes from the absolute components, in degrees. A quarter-turn offset
            // is then added, chosen from the signs of the unmodified components tt and ty and from
            // which component is larger.
            double ang = Math.Atan(cy / cx);
            ang *= (180 / Math.PI);

            if (cx > cy)
            {

                if (tt < 0 && ty < 0)
                {
                    //3rd quad
                    ang += 270;
                }
                else if (tt < 0 && ty >= 0)
                {
                    //2nd quad
                }
                else if (tt >= 0 && ty < 0)
                {
                    //4th quad
                    ang += 180;

                }
                else if (tt >= 0 && ty >= 0)
                {
                    //1st quad
                    ang += 90;
                }
            }
            else
            {
                if (tt < 0 && ty < 0)
                {
                    //3rd quad
                    ang += 180;
                }
                else if (tt < 0 && ty >= 0)
                {
                    //2nd quad
                    ang += 270;
                }
                else if (tt >= 0 && ty < 0)
                {
                    //4th quad
                    ang += 90;
                }
                else if (tt >= 0 && ty >= 0)
                {
                    //1st quad
                }
            }
            // The box-built ellipse is rotated by -ang degrees about its center, then appended
            // without joining earlier figures.
            Matrix trans = new Matrix();
            trans.RotateAt(-(float)ang, new PointF((float)x, (float)(y)));

            gp1.Transform(trans);
            worklayer.AddPath(gp1, false);
            // An ellipse with ratio exactly 1 and a sweep above 6.27 radians (t2 is in degrees)
            // is also a drill candidate, with its half-width as radius.
            if (ratio == 1 && Math.Abs(t2) * Math.PI / 180 > 6.27)
            {
                drillpoints[layernum].Add(new Drilldatas((int)x, (int)y, (int)minor));
            }
            worklayer.CloseFigure();

            }

            /// <summary>
            /// Flattens a layer's path and turns each pair of consecutive points inside each
            /// subpath into a layer.lines segment in integer path units, widening XMax, XMin, YMax
            /// and YMin by both ends. The closing edge of a closed subpath is not emitted, so a
            /// figure only appears closed when it carries its own closing segment, as polylines do.
            /// </summary>
            public void pathtolayerobject(Layerdatas inputlayer, out layer impin)
            {
                //Layer created from Layersdata simple layer with list only
                GraphicsPath inputworklayer = inputlayer.worklayer;
                layer templayerobject = new layer();
                templayerobject.layername = inputlayer.Layername;
                templayerobject.line = new layer.lines[0];
                // Flatness is arctolerance * mscale cast to int, which is 100 with the defaults.
                double flatness = arctolerance * mscale;
                // Flatten changes the path passed in, which is the same object held in layerdatas.
                inputworklayer.Flatten(new Matrix(), (float)(int)flatness);
                GraphicsPathIterator plistgpi = new GraphicsPathIterator(inputworklayer);
                plistgpi.Rewind();
                int totalpointinpath = 0;
                for (int f = 0; f < plistgpi.SubpathCount; f++)
                {
                    int startIndex, endIndex;
                    bool isClosed;
                    plistgpi.NextSubpath(out startIndex, out endIndex, out isClosed);
                    PointF[] FlattenedPoints = inputworklayer.PathPoints;
                    for (int i = startIndex; i < endIndex; i++)
                    {
                        // The array grows by one for each segment, so a subpath of n points gives
                        // n - 1 entries.
                        Array.Resize(ref templayerobject.line, templayerobject.line.Length + 1);
                        templayerobject.line[totalpointinpath] = new layer.lines();
                        templayerobject.line[totalpointinpath].setcoords(
                            (int)FlattenedPoints[i].X,
                            (int)FlattenedPoints[i].Y,
                            (int)FlattenedPoints[i + 1].X,
                            (int)FlattenedPoints[i + 1].Y);
                        totalpointinpath++;
                        //Max and Min value updating
                        if (FlattenedPoints[i].X > XMax)
                            XMax = FlattenedPoints[i].X;
                        if (FlattenedPoints[i].X < XMin)
                            XMin = FlattenedPoints[i].X;

                        if (FlattenedPoints[i].Y > YMax)
                            YMax = FlattenedPoints[i].Y;
                        if (FlattenedPoints[i].Y < YMin)
                            YMin = FlattenedPoints[i].Y;
                        if (FlattenedPoints[i+1].X > XMax)
                            XMax = FlattenedPoints[i+1].X;
                        if (FlattenedPoints[i+1].X < XMin)
                            XMin = FlattenedPoints[i+1].X;

                        if (FlattenedPoints[i+1].Y > YMax)
                            YMax = FlattenedPoints[i+1].Y;
                        if (FlattenedPoints[i+1].Y < YMin)
                            YMin = FlattenedPoints[i+1].Y;
                    }

                }

                impin = templayerobject;
            }

            /// <summary>
            /// Per-text state: the content and font of the current run, its height in drawing
            /// units, the insertion point, the pen offsets, and the rotation as either an angle or
            /// a direction vector.
            /// </summary>
            public struct textstruct
            {
                public string text;
                public bool Isnewline;
                public string fontname;
                public bool Isitalic;
                public bool Isbold;
                public double textheight;
                public double spacing;
                public double oriX;
                /// <summary>
                /// Stored with its sign flipped from the DXF value.
                /// </summary>
                public double oriY;
                /// <summary>
                /// Pen offsets in path units from the insertion point. Ytol grows by one line at
                /// each \P; Xtol grows by each run's advance and returns to 0 at \P.
                /// </summary>
                public double Ytol;
                public double Xtol;
                /// <summary>
                /// Angle in degrees. It is null when no angle was read, or when groups 11 and 21
                /// replaced it.
                /// </summary>
                public double? rotationangle;
                public double? rotangleXcomponent;
                public double? rotangleYcomponent;
            }

        }
}
