/*
 * Holds the loaded DXF data and the cut settings, and turns one layer's closed polygons into
 * toolpaths. LoadDXF builds a fresh reader, reads the file and splits its layers into Layersdata.
 * createcut, createonlinecut and createpocket then read Settings and
 * Layersdata[Settings.layernumber]. They leave their results in cutpoly, cutpolyarray, resultpoly
 * and polylist for the drawing code. The tool diameter is turned into polygon units with the
 * reader's mscale, so LoadDXF must run before any create method.
 */
using System;
using System.Collections.Generic;
using ClipperLib;
using System.Windows.Forms;
using System.Globalization;

namespace FENBENOR
{
    public class CInterface
    {
        /// <summary>
        /// Parameters read by the create methods; tooldia is multiplied by reader.mscale before
        /// use, and a layernumber of -1 makes every create method return without changing anything.
        /// </summary>
        public struct Setting
        {
            public double tooldia;//Tool diameter
            public double tooloverlap;//pocketing tool overlap for factor
            public String layername;
            public int layernumber;
            public int Operationnumber;//0 Climb 1 Conventional
            public double arctolerance;
        }

        public float zoom = 1.4285715f;
        /// <summary>
        /// Origin in scaled units; draw2D.drawruler divides it by reader.mscale and subtracts it
        /// from the drawing bounds for its coordinate labels.
        /// </summary>
        public double originX;
        public double originY;
        string openthisfile;
        /// <summary>
        /// One entry per layer, rebuilt by Doload; Settings.layernumber indexes into it.
        /// </summary>
        public List<Clayerdata> Layersdata;

        public List<List<IntPoint>> cutpoly;
        public List<List<IntPoint>> resultpoly;

        /// <summary>
        /// createcut and createonlinecut store a one-entry list holding cutpoly here; createpocket
        /// leaves it empty.
        /// </summary>
        public List<List<List<IntPoint>>> cutpolyarray;
        /// <summary>
        /// Pocket rings grouped by offset pass, as reordered by sortpath.Sortpockets.
        /// </summary>
        public List<List<List<IntPoint>>> polylist;

        public Form1 mainform;

        public Setting Settings;

        public DXFImporter.DXFreader reader = new DXFImporter.DXFreader();

        /// <summary>
        /// An empty filename still replaces the reader and its settings but skips reading, so the
        /// previous Layersdata stays.
        /// </summary>
        public void LoadDXF(String filename)
        {
            reader = new DXFImporter.DXFreader();
            reader.mainform = mainform;
            reader.arctolerance = Settings.arctolerance;
            openthisfile = filename;
            if (openthisfile == "")
            {
                return;
            }
            Doload();
        }


        private void Doload()
        {
            // Layersdata is replaced after each read, discarding layers from any earlier file.
            reader.ReadFromFile(openthisfile);
            reader.worklayer = null;
            Layersdata = new List<Clayerdata>();
            sortpath sorter = new sortpath();
            sorter.Getopenandclosedlayers(reader.Layersum, out Layersdata);

        }


        public void createcut()
        {
            // The diameter is printed, both '.' and ',' are forced to the current culture's
            // separator, and Convert.ToDecimal then parses it with that same culture.
            char dl = Convert.ToChar(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator);
            if (Settings.layernumber != -1)
            {

                string tooldiatext = Settings.tooldia.ToString();
              
                tooldiatext = tooldiatext.Replace('.', dl);
                tooldiatext = tooldiatext.Replace(',', dl);
                int whichlayer = Settings.layernumber;
                cutpoly = new List<List<IntPoint>>();
                operations process = new operations();
                // Half the diameter times mscale gives the tool radius in polygon units, e.g. 3
                // with mscale 1000 gives 1500.
                double cuttooldouble = (double)Convert.ToDecimal(tooldiatext) * reader.mscale / 2;
                // Operationnumber 1 flips the sign, so the offset below goes the opposite way from
                // the climb case.
                if (Settings.Operationnumber == 1)
                {
                    cuttooldouble = -cuttooldouble;
                }

                cutpoly = process.offsetpath(Layersdata[whichlayer].Closedpoly, -cuttooldouble);
                // Sorting by the X of each polygon's first point orders the cuts left to right;
                // each polygon needs at least one point for this comparison.
                cutpoly.Sort((p1, p2) => p1[0].X.CompareTo(p2[0].X));

                cutpolyarray = new List<List<List<IntPoint>>>();
                cutpolyarray.Add(cutpoly);
            }

        }
        public void createonlinecut()
        {
            char dl = Convert.ToChar(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator);
            if (Settings.layernumber != -1)
            {

                string tooldiatext = Settings.tooldia.ToString();
              
                tooldiatext = tooldiatext.Replace('.', dl);
                tooldiatext = tooldiatext.Replace(',', dl);
                int whichlayer = Settings.layernumber;
                cutpoly = new List<List<IntPoint>>();
                operations process = new operations();
                double cuttooldouble = (double)Convert.ToDecimal(tooldiatext) * reader.mscale / 2;
                if (Settings.Operationnumber == 1)
                {
                    cuttooldouble = -cuttooldouble;
                }
                // No offset is applied here, and cutpoly is the layer's own list, so the sort
                // below reorders Layersdata[whichlayer].Closedpoly in place.
                cutpoly = Layersdata[whichlayer].Closedpoly;
                cutpoly.Sort((p1, p2) => p1[0].X.CompareTo(p2[0].X));
                
                cutpolyarray = new List<List<List<IntPoint>>>();
                cutpolyarray.Add(cutpoly);
            }
        }


        public void createpocket()
        {
            char dl = Convert.ToChar(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator);
            if (Settings.layernumber != -1)
            {

                string tooldiatext = Settings.tooldia.ToString();
             
                tooldiatext = tooldiatext.Replace('.', dl);
                tooldiatext = tooldiatext.Replace(',', dl);
                int whichlayer = Settings.layernumber;
                cutpoly = new List<List<IntPoint>>();
                operations process = new operations();
                double cuttooldouble = (double)Convert.ToDecimal(tooldiatext) * reader.mscale / 2;
                if (Settings.Operationnumber == 1)
                {
                    cuttooldouble = -cuttooldouble;

                }
                cutpoly = Layersdata[whichlayer].Closedpoly;
                resultpoly = new List<List<IntPoint>>();
                polylist = new List<List<List<IntPoint>>>();
                // The first pass offsets by the tool radius; later passes step by k, the tool
                // diameter reduced by tooloverlap percent.
                bool firstpass = true;
                double k = cuttooldouble;
                List<List<IntPoint>> cutpoly1 = new List<List<IntPoint>>();
                do
                {
                    
                    cutpoly = process.offsetpath(cutpoly, -Math.Abs(k));
                    int cutpolysize = cutpoly.Count;
                  
                    
                    if (firstpass)
                    {
                        // With a radius of 1000 and a tooloverlap of 40, k = 2*1000*60/100 = 1200;
                        // Math.Abs keeps the sign set by Operationnumber out of the step.
                        k = (2 * cuttooldouble * (100 - Settings.tooloverlap) / 100);
                        firstpass = false;
                        
                    }

                    for (int polyind = 0; polyind < cutpoly.Count; polyind++)
                    {
                        resultpoly.Add(cutpoly[polyind]);
                    }
                    // The loop ends only when offsetpath returns no polygons, and that empty pass
                    // is also appended as the last entry.
                    polylist.Add(cutpoly);
                } while (cutpoly.Count > 0);

                
                sortpath sorter = new sortpath();
                // Sortpockets receives the radius as a positive value whatever Operationnumber is.
                polylist = sorter.Sortpockets(polylist, Math.Abs(cuttooldouble));
                cutpolyarray = new List<List<List<IntPoint>>>();
            }
        }
    }
}
