/*
 * Starts the Windows Forms application. In sortpath, it turns each layer of loose integer line
 * segments into closed point loops and leftover open segments. Getopenandclosedlayers drives this
 * per layer: getclosedpaths prunes segments until each remaining endpoint touches another segment,
 * sortpolygons chains those into deduplicated loops, getopenpaths keeps the original segments that
 * are no loop edge, and addpathtopolygons converts the loops to Clipper IntPoint lists. Endpoints
 * match only by exact integer equality. Sortpockets separately groups polygons of successive
 * levels into chains, using Isintolerance to compare their first points.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using ClipperLib;

namespace FENBENOR
{
    /// <summary>
    /// Holds only the entry point, which sets application-wide rendering defaults and then runs
    /// Form1's message loop on the single-threaded apartment thread that Windows Forms requires.
    /// </summary>
    static class Program
    {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        static void Main()
        {
            // Both defaults must be set before any window exists;
            // SetCompatibleTextRenderingDefault throws once a window has been created.
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new Form1());
        }


    }

    /// <summary>
    /// Has no fields, so every method works only on its arguments and out parameters; a fresh
    /// instance per layer behaves the same as a reused one.
    /// </summary>
    class sortpath
    {
        /// <summary>
        /// Fills openpath with new line objects for every segment of inputall that does not
        /// coincide, in either direction, with an edge of any loop in closedpath. The edges of a
        /// loop are its consecutive point pairs plus the closing pair from last point to first.
        /// Always returns 0. Example: for loop (10,0),(0,0),(0,10), segment (0,10)-(10,0) equals
        /// the closing edge and is dropped, while (10,0)-(20,0) is kept.
        /// </summary>
        public int getopenpaths(layer inputall, clayer closedpath, out layer openpath)
        {
            bool ispartofanypolygon = false;
            openpath = new layer();
            openpath.line = new layer.lines[0];
            for (int lineind = 0; lineind < inputall.line.Length; lineind++)
            {
                // Reset for each segment; a single edge match in any loop is enough to drop it,
                // and later checks cannot clear the flag.
                ispartofanypolygon = false;
                for (int pind = 0; pind < closedpath.path.Length; pind++)
                {
                    int poind;
                    // Stops one short of the end so poind + 1 stays in range; a one-point path
                    // contributes no edge here.
                    for (poind = 0; poind < closedpath.path[pind].X.Length - 1; poind++)
                    {
                        if (inputall.line[lineind].X1 == closedpath.path[pind].X[poind] && inputall.line[lineind].Y1 == closedpath.path[pind].Y[poind]
                        && inputall.line[lineind].X2 == closedpath.path[pind].X[poind + 1] && inputall.line[lineind].Y2 == closedpath.path[pind].Y[poind + 1])
                        {
                            ispartofanypolygon = true;

                        }
                        else if (inputall.line[lineind].X1 == closedpath.path[pind].X[poind + 1] && inputall.line[lineind].Y1 == closedpath.path[pind].Y[poind + 1]
                        && inputall.line[lineind].X2 == closedpath.path[pind].X[poind] && inputall.line[lineind].Y2 == closedpath.path[pind].Y[poind])
                        {
                            ispartofanypolygon = true;

                        }
                        else
                        {

                        }
                    }
                    // Tests the closing edge, only for paths of at least two points, so loops
                    // stored without a repeated first point still count that edge.
                    if (closedpath.path[pind].X.Length - 1 > 0)
                    {
                        if (inputall.line[lineind].X1 == closedpath.path[pind].X[0] && inputall.line[lineind].Y1 == closedpath.path[pind].Y[0]
                        && inputall.line[lineind].X2 == closedpath.path[pind].X[closedpath.path[pind].X.Length - 1] && inputall.line[lineind].Y2 == closedpath.path[pind].Y[closedpath.path[pind].X.Length - 1])
                        {
                            ispartofanypolygon = true;

                        }
                        else if (inputall.line[lineind].X1 == closedpath.path[pind].X[closedpath.path[pind].X.Length - 1] && inputall.line[lineind].Y1 == closedpath.path[pind].Y[closedpath.path[pind].X.Length - 1]
                        && inputall.line[lineind].X2 == closedpath.path[pind].X[0] && inputall.line[lineind].Y2 == closedpath.path[pind].Y[0])
                        {
                            ispartofanypolygon = true;

                        }
                        else
                        {

                        }
                    }
                    
                }
                if (!ispartofanypolygon)
                {
                    // The array grows by one per kept segment, so open segments keep their input
                    // order.
                    Array.Resize(ref openpath.line, openpath.line.Length + 1);
                    openpath.line[openpath.line.Length - 1] = new layer.lines();
                    openpath.line[openpath.line.Length - 1].setcoords(inputall.line[lineind].X1, inputall.line[lineind].Y1, inputall.line[lineind].X2, inputall.line[lineind].Y2);
                }
                else
                {

                }
            }
            return 0;
        }
        //Returns closed paths only
        public int getclosedpaths(layer input,out layer closedpath)
        {
            // This new layer is replaced immediately, and the loop below assigns a freshly built
            // layer on every pass, so the caller never receives input itself.
            closedpath = new layer();
            closedpath = input;
            int lastlength = 0;
            int sndlastlength = 0;

            // Pruning repeats until the segment count stops changing, since removing a dangling
            // segment can leave its neighbour dangling. Example: a square with a two-segment tail
            // has the tail tip removed on pass one (count 5), the other tail segment on pass two
            // (count 4), and pass three keeps 4, ending the loop. If the first pass leaves
            // nothing, 0 equals the initial sndlastlength and the loop ends.
            do {
                removestandalonelines(closedpath, out closedpath);
                sndlastlength = lastlength;
                lastlength = closedpath.line.Length;
            } while (lastlength != sndlastlength);



            return 0;
        }

        /// <summary>
        /// Keeps a segment only when each of its two endpoints equals an endpoint of some other
        /// segment, and copies the kept ones into new line objects in input order. Segments are
        /// told apart by index, so an exact duplicate of a segment counts as its neighbour. Every
        /// pair is compared, so cost grows with the square of the segment count. Always returns 0.
        /// </summary>
        private int removestandalonelines(layer input, out layer closedpath)
        {
            closedpath = new layer();
            closedpath.line = new layer.lines[0];
            for (int firstind = 0; firstind < input.line.Length; firstind++)
            {
                bool pointa = false;
                bool pointb = false;
                for (int sndind = 0; sndind < input.line.Length; sndind++)
                {
                    // Skipping the segment itself is needed, otherwise each endpoint would match
                    // its own segment and nothing would be pruned.
                    if (firstind != sndind)
                    {
                        if (input.line[firstind].X1 == input.line[sndind].X1 && input.line[firstind].Y1 == input.line[sndind].Y1)
                        {
                            pointa = true;
                        }
                        if (input.line[firstind].X1 == input.line[sndind].X2 && input.line[firstind].Y1 == input.line[sndind].Y2)
                        {
                            pointa = true;
                        }
                        if (input.line[firstind].X2 == input.line[sndind].X1 && input.line[firstind].Y2 == input.line[sndind].Y1)
                        {
                            pointb = true;
                        }
                        if (input.line[firstind].X2 == input.line[sndind].X2 && input.line[firstind].Y2 == input.line[sndind].Y2)
                        {
                            pointb = true;
                        }
                    }
                }

                if (pointa)
                {
                    if (pointb)
                    {
                        //Ha a vonal minden pontjából csatlakozik másikbol, akkor belerakjuk a closed layerek közé
                        Array.Resize(ref closedpath.line, closedpath.line.Length + 1);
                        closedpath.line[closedpath.line.Length - 1] = new layer.lines();
                        closedpath.line[closedpath.line.Length - 1].setcoords(input.line[firstind].X1, input.line[firstind].Y1, input.line[firstind].X2, input.line[firstind].Y2);
                    }
                }
            }
            return 0;
        }



        /// <summary>
        /// Removes empty point lists from every layer's Closedpoly in place. The decrement after
        /// RemoveAt makes the loop re-examine the element that shifted into the freed index, so
        /// consecutive empty lists are all removed.
        /// </summary>
        public void Removezeropolygons(ref List<Clayerdata> Layersdata)
        {
            for (int layerind = 0; layerind < Layersdata.Count; layerind++)
            {
                for (int polyind = 0; polyind < Layersdata[layerind].Closedpoly.Count; polyind++)
                {
                    if (Layersdata[layerind].Closedpoly[polyind].Count == 0)
                    {
                        Layersdata[layerind].Closedpoly.RemoveAt(polyind);
                        polyind--;
                    }
                }
            }
        }
        /// <summary>
        /// Runs the pipeline per layer and returns one Clayerdata per input layer in the same
        /// order. sortpolygons must run before getopenpaths, which compares against its loops.
        /// getopenpaths gets the original layer rather than the pruned one, so segments removed by
        /// pruning come back as open segments.
        /// </summary>
        public void Getopenandclosedlayers(List<layer> Layersum, out List<Clayerdata> Layersdata)
        {
            List<Clayerdata> layersdatareturn = new List<Clayerdata>();
            for (int i = 0; i < Layersum.Count; i++)
            {
                sortpath cSortpath = new sortpath();

                layer openlayer;
                layer closedlayer;
                layer layerdata = Layersum[i];

                // closedlayer holds new line objects, so the jelzo values sortpolygons writes do
                // not touch the segments in Layersum.
                cSortpath.getclosedpaths(layerdata, out closedlayer);
                clayer paths;
                cSortpath.sortpolygons(closedlayer, out paths);
                cSortpath.getopenpaths(layerdata, paths, out openlayer);
                

                Clayerdata returnpath = new Clayerdata();
                returnpath.Closedlayer = paths;
                returnpath.Openlayer = openlayer;
                returnpath.Layername = Layersum[i].layername;

                List<List<IntPoint>> closedpolys;
                this.addpathtopolygons(paths, out closedpolys);
                returnpath.Closedpoly = closedpolys;
                layersdatareturn.Add(returnpath);
            }
            Layersdata = layersdatareturn;
            // Only Closedpoly is filtered; Closedlayer keeps every path sortpolygons returned, so
            // the two can differ in count.
            Removezeropolygons(ref Layersdata);
        }
        /// <summary>
        /// Replaces lb2's items with a header per loop followed by one item per point; no separator
        /// precedes "y", so a point reads like "x: 10y: 0".
        /// </summary>
        public void writeobjectstolist(clayer closedlayer, ListBox lb2)
        {
            lb2.Items.Clear();
            for (int polyind = 0; polyind < closedlayer.path.Length; polyind++)
            {
                lb2.Items.Add("***new object*** " + polyind);
                for (int pointind = 0; pointind < closedlayer.path[polyind].X.Length; pointind++)
                {
                    lb2.Items.Add("x: " + closedlayer.path[polyind].X[pointind] + "y: " + closedlayer.path[polyind].Y[pointind]);
                }
            }
        }
        /// <summary>
        /// Tries each segment as a starting edge. From its first endpoint the chain repeatedly
        /// takes the lowest-index unused segment touching the chain end, moves the end to that
        /// segment's far endpoint and rescans from index 0, until the end reaches the start
        /// segment's second endpoint. The visiting order is written into jelzo of inclosedpath's
        /// own segments. A closed chain becomes one point per segment. A loop whose points all
        /// appear in a stored loop of the same size is skipped, since a loop is found again from
        /// each of its edges. Chains that never close add nothing.
        /// </summary>
        public void sortpolygons(layer inclosedpath, out clayer outclosedpath)
        {
            // Scratch point arrays for the loop being built, emptied after each closed chain.
            int[] pointXstore = new int[0];
            int[] pointYstore = new int[0];
            // Next free slot of closedpath.path; it grows only when a loop is stored, so it always
            // equals that array's length.
            int closedpathind = 0;
            clayer closedpath = new clayer();
            closedpath.path = new clayer.paths[0];

            int ax = 0, ay = 0, bx = 0, by = 0;
            int ax2 = 0, ay2 = 0, bx2 = 0, by2 = 0;

            int startx, starty;
            int unitind;
            bool didend;

            for (int linelooping = 0; linelooping < inclosedpath.line.Length; linelooping++)
            {
                didend = false;
                ax = inclosedpath.line[linelooping].X1;
                ay = inclosedpath.line[linelooping].Y1;
                bx = inclosedpath.line[linelooping].X2;
                by = inclosedpath.line[linelooping].Y2;
                // The chain grows from the start segment's first endpoint and is closed once its
                // end reaches bx, by.
                startx = ax;
                starty = ay;

                unitind = 0;
                int lastpoint = 0;
                // jelzo -1 marks a segment as unused for this start, and the start segment takes
                // order 0, so each start begins with a clean marking.
                for (int ind = 0; ind < inclosedpath.line.Length; ind++)
                {
                    inclosedpath.line[ind].jelzo = -1;
                }
                inclosedpath.line[linelooping].jelzo = lastpoint;
                lastpoint++;
                for (; unitind < inclosedpath.line.Length && !didend; unitind++)
                {
                    //Check if matching line and is not already checked
                    if (inclosedpath.line[unitind].jelzo == -1)
                    {
                        ax2 = inclosedpath.line[unitind].X1;
                        ay2 = inclosedpath.line[unitind].Y1;
                        bx2 = inclosedpath.line[unitind].X2;
                        by2 = inclosedpath.line[unitind].Y2;
                        //if the end is the start of the current line
                        if (ax2 == startx && ay2 == starty)
                        {
                            inclosedpath.line[unitind].jelzo = lastpoint;
                            startx = inclosedpath.line[unitind].X2;
                            starty = inclosedpath.line[unitind].Y2;
                            lastpoint++;
                            // Setting -1 lets the for increment restart the scan at index 0,
                            // because a segment skipped earlier may touch the new chain end.
                            unitind = -1;
                        }
                        else if (bx2 == startx && by2 == starty)
                        {
                            inclosedpath.line[unitind].jelzo = lastpoint;
                            startx = inclosedpath.line[unitind].X1;
                            starty = inclosedpath.line[unitind].Y1;
                            lastpoint++;
                            unitind = -1;
                        }
                        //Ha most csatlakozott a végéhez, akkor lezárjuk a polygont és az outpathoz adjuk
                        if (startx == bx && starty == by)
                        {
                            // Closure is tested here, inside the unused-segment branch, right
                            // after a possible match has moved startx and starty to the new chain
                            // end.
                            layer closedsortedpolygon = new layer();
                            closedsortedpolygon.line = new layer.lines[0];
                            int polycreated = 0;
                            int polyind = 0;
                            // Gathers the chain's segments in jelzo order 0 to lastpoint - 1. Each
                            // of those order values was assigned exactly once, so each search
                            // succeeds; polyind = -1 restarts the search at index 0 for the next
                            // value.
                            while (polycreated < lastpoint)
                            {
                                if (inclosedpath.line[polyind].jelzo == polycreated)
                                {
                                    polycreated++;
                                    Array.Resize(ref closedsortedpolygon.line, closedsortedpolygon.line.Length + 1);
                                    closedsortedpolygon.line[closedsortedpolygon.line.Length - 1] = new layer.lines();
                                    closedsortedpolygon.line[closedsortedpolygon.line.Length - 1].setcoords(inclosedpath.line[polyind].X1, inclosedpath.line[polyind].Y1, inclosedpath.line[polyind].X2, inclosedpath.line[polyind].Y2);
                                    closedsortedpolygon.line[closedsortedpolygon.line.Length - 1].jelzo = inclosedpath.line[polyind].jelzo;
                                    polyind = -1;
                                }
                                polyind++;
                            }
                            //Összekapcsoljuk a vonalakat
                            for (int clearind = 0; clearind < closedsortedpolygon.line.Length - 1; clearind++)
                            {
                                // For each consecutive pair, the endpoint the two segments share
                                // is stored at index clearind + 1; for the first pair, the first
                                // segment's other endpoint goes to index 0 first. n segments give
                                // n points, with the closing edge implied. Example: (0,0)-(10,0),
                                // (0,10)-(0,0), (10,0)-(0,10) give (10,0), (0,0), (0,10).
                                if (closedsortedpolygon.line[clearind].X1 == closedsortedpolygon.line[clearind + 1].X1 && closedsortedpolygon.line[clearind].Y1 == closedsortedpolygon.line[clearind + 1].Y1)
                                {
                                    if (clearind == 0)
                                    {
                                        Array.Resize(ref pointXstore, pointXstore.Length + 1);
                                        Array.Resize(ref pointYstore, pointYstore.Length + 1);
                                        pointXstore[0] = closedsortedpolygon.line[clearind].X2;
                                        pointYstore[0] = closedsortedpolygon.line[clearind].Y2;
                                    }
                                    Array.Resize(ref pointXstore, pointXstore.Length + 1);
                                    Array.Resize(ref pointYstore, pointYstore.Length + 1);
                                    pointXstore[clearind + 1] = closedsortedpolygon.line[clearind].X1;
                                    pointYstore[clearind + 1] = closedsortedpolygon.line[clearind].Y1;
                                }
                                else if (closedsortedpolygon.line[clearind].X2 == closedsortedpolygon.line[clearind + 1].X2 && closedsortedpolygon.line[clearind].Y2 == closedsortedpolygon.line[clearind + 1].Y2)
                                {
                                    if (clearind == 0)
                                    {
                                        Array.Resize(ref pointXstore, pointXstore.Length + 1);
                                        Array.Resize(ref pointYstore, pointYstore.Length + 1);
                                        pointXstore[0] = closedsortedpolygon.line[clearind].X1;
                                        pointYstore[0] = closedsortedpolygon.line[clearind].Y1;
                                    }

                                    Array.Resize(ref pointXstore, pointXstore.Length + 1);
                                    Array.Resize(ref pointYstore, pointYstore.Length + 1);
                                    pointXstore[clearind + 1] = closedsortedpolygon.line[clearind].X2;
                                    pointYstore[clearind + 1] = closedsortedpolygon.line[clearind].Y2;
                                }
                                else if (closedsortedpolygon.line[clearind].X1 == closedsortedpolygon.line[clearind + 1].X2 && closedsortedpolygon.line[clearind].Y1 == closedsortedpolygon.line[clearind + 1].Y2)
                                {
                                    if (clearind == 0)
                                    {
                                        Array.Resize(ref pointXstore, pointXstore.Length + 1);
                                        Array.Resize(ref pointYstore, pointYstore.Length + 1);
                                        pointXstore[0] = closedsortedpolygon.line[clearind].X2;
                                        pointYstore[0] = closedsortedpolygon.line[clearind].Y2;
                                    }

                                    Array.Resize(ref pointXstore, pointXstore.Length + 1);
                                    Array.Resize(ref pointYstore, pointYstore.Length + 1);
                                    pointXstore[clearind + 1] = closedsortedpolygon.line[clearind].X1;
                                    pointYstore[clearind + 1] = closedsortedpolygon.line[clearind].Y1;
                                }
                                else if (closedsortedpolygon.line[clearind].X2 == closedsortedpolygon.line[clearind + 1].X1 && closedsortedpolygon.line[clearind].Y2 == closedsortedpolygon.line[clearind + 1].Y1)
                                {
                                    if (clearind == 0)
                                    {
                                        Array.Resize(ref pointXstore, pointXstore.Length + 1);
                                        Array.Resize(ref pointYstore, pointYstore.Length + 1);
                                        pointXstore[0] = closedsortedpolygon.line[clearind].X1;
                                        pointYstore[0] = closedsortedpolygon.line[clearind].Y1;
                                    }

                                    Array.Resize(ref pointXstore, pointXstore.Length + 1);
                                    Array.Resize(ref pointYstore, pointYstore.Length + 1);
                                    pointXstore[clearind + 1] = closedsortedpolygon.line[clearind].X2;
                                    pointYstore[clearind + 1] = closedsortedpolygon.line[clearind].Y2;
                                }



                            }
                            // A new loop is a duplicate when a stored loop has the same point
                            // count and enough of its points match points of the new loop,
                            // whatever their order or starting point. samecount counts each
                            // matching pair, and samefound is set once it reaches the point count.
                            int samecount = 0;

                            bool samefound = false;
                            for (int outpathcompareind = 0; outpathcompareind < closedpath.path.Length; outpathcompareind++)
                            {
                                if (pointXstore.Length == closedpath.path[outpathcompareind].X.Length)
                                {
                                    samecount = 0;
                                    for (int pointind = 0; pointind < pointXstore.Length; pointind++)
                                    {
                                        for (int comparedpointind = 0; comparedpointind < pointXstore.Length; comparedpointind++)
                                        {
                                            if (pointXstore[comparedpointind] == closedpath.path[outpathcompareind].X[pointind] && pointYstore[comparedpointind] == closedpath.path[outpathcompareind].Y[pointind])
                                            {
                                                samecount++;
                                                if (samecount >= pointXstore.Length)
                                                {
                                                    samefound = true;
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                            if (!samefound)
                            {
                                samecount = 0;
                                Array.Resize(ref closedpath.path, closedpath.path.Length + 1);
                                // closedpathind equals the old length here, so it addresses the
                                // slot the resize just added.
                                closedpath.path[closedpathind] = new clayer.paths();
                                closedpath.path[closedpathind].X = new int[0];
                                closedpath.path[closedpathind].Y = new int[0];
                                for (int rind = 0; rind < pointXstore.Length; rind++)
                                {
                                    Array.Resize(ref closedpath.path[closedpathind].X, closedpath.path[closedpathind].X.Length + 1);
                                    Array.Resize(ref closedpath.path[closedpathind].Y, closedpath.path[closedpathind].Y.Length + 1);
                                    closedpath.path[closedpathind].X[rind] = pointXstore[rind];
                                    closedpath.path[closedpathind].Y[rind] = pointYstore[rind];
                                }
                                closedpathind++;
                            }

                            // didend ends the scan for this start segment; the next start resets
                            // every jelzo anyway.
                            pointXstore = new int[0];
                            pointYstore = new int[0];
                            didend = true;
                        }
                    }
                }
            }
            outclosedpath = closedpath;
        }
        /// <summary>
        /// Converts each loop's parallel X and Y arrays into one Clipper IntPoint list, keeping
        /// loop order and point order; a loop with no points gives an empty list, which
        /// Removezeropolygons later drops.
        /// </summary>
        public void addpathtopolygons(clayer closedlayer, out List<List<IntPoint>> outpolys)
        {
            outpolys = new List<List<IntPoint>>();
            List<IntPoint> storepath = new List<IntPoint>();
            for (int ind = 0; ind < closedlayer.path.Length; ind++)
            {
                storepath = new List<IntPoint>();
                for (int x = 0; x < closedlayer.path[ind].X.Length; x++)
                {
                    storepath.Add(new IntPoint(closedlayer.path[ind].X[x], closedlayer.path[ind].Y[x]));
                }
                outpolys.Add(storepath);
            }
        }


        /// <summary>
        /// Treats poly as ordered levels, each a list of polygons, and links polygons of
        /// neighbouring levels into groups. Each first-level polygon starts a group. A later
        /// polygon joins the group of the first previous-level polygon whose first point lies
        /// within 4 times tolerance of its own, and the rest start new groups. Only the directly
        /// preceding level is compared. poly is consumed and ends empty. Example: levels [P, Q] and
        /// [R], with R near Q only, give [[P], [Q, R]].
        /// </summary>
        public List<List<List<IntPoint>>> Sortpockets(List<List<List<IntPoint>>> poly, double tolerance)
        {
            List<List<List<IntPoint>>> returnpoly = new List<List<List<IntPoint>>>();
            List<List<IntPoint>> prevpoly = new List<List<IntPoint>>();
            List<List<IntPoint>> currentpoly = new List<List<IntPoint>>();
            // polycolors[k] is the returnpoly group index of prevpoly[k]; sndpoliind builds the
            // same mapping for the current level.
            List<int> polycolors = new List<int>();
            List<int> sndpoliind = new List<int>();
            // Counts processed levels; 0 selects the first-level branch that opens one group per
            // polygon.
            int nonullstep = 0;
            polycolors = new List<int>();
            sndpoliind = new List<int>();
            while (poly.Count != 0)
            {
                
                sndpoliind = new List<int>();
                currentpoly = new List<List<IntPoint>>();
                
                for (int i = 0; i < poly[0].Count; i++)
                {
                    if(nonullstep == 0)
                    {
                        returnpoly.Add(new List<List<IntPoint>>());
                        prevpoly.Add(poly[0][i]);
                        returnpoly[returnpoly.Count - 1].Add(poly[0][i]);
                        // returnpoly starts empty, so the group index of the first level's i-th
                        // polygon is i.
                        polycolors.Add(i);
                    }
                    else
                    {
                        for (int s = 0; s < prevpoly.Count; s++)
                        {
                            if (Isintolerance(prevpoly[s], poly[0][i], tolerance))
                            {
                                currentpoly.Add(poly[0][i]);
                                sndpoliind.Add(polycolors[s]);
                                returnpoly[polycolors[s]].Add(poly[0][i]);
                                // After removing the match, i = 0 and s = -1 restart the
                                // comparison with the level's new first polygon. When the level
                                // becomes empty, i = -1 and break end the outer loop as well,
                                // since i++ gives 0, which is not below the count.
                                poly[0].RemoveAt(i);
                                s = -1;
                                i = 0;
                                if (poly[0].Count == 0)
                                {
                                    i = -1;
                                    break;
                                }
                            }

                        }
                    }
                    

                }
                if (nonullstep != 0)
                {
                    if (poly[0].Count != 0)
                    {
                        // Polygons left on a later level matched no previous polygon, so each
                        // opens a new group appended to returnpoly.
                        for (int i = 0; i < poly[0].Count; i++)
                        {
                            returnpoly.Add(new List<List<IntPoint>>());
                            returnpoly[returnpoly.Count - 1].Add(poly[0][i]);
                            currentpoly.Add(poly[0][i]);
                            sndpoliind.Add(returnpoly.Count - 1);
                        }
                    }
                }
                poly.RemoveAt(0);
                
                // On the first level, prevpoly and polycolors were filled in the loop above, so
                // they are replaced only from the second level on.
                if (nonullstep != 0)
                {
                    prevpoly = currentpoly;
                    polycolors = sndpoliind;
                }
                nonullstep++;
                
            }

            return returnpoly;
        }
        /// <summary>
        /// Merges at most one pair of groups per call. For the first groups i and s found in index
        /// order with polygons close to each other, it returns those two groups' polygons joined
        /// into one group, followed by every other group in order. With no such pair it returns a
        /// new list holding the same groups as orig. Group lists are shared with orig, not copied.
        /// Example: groups G0, G1, G2 where only G0 and G2 touch give [G0 plus G2, G1].
        /// </summary>
        private List<List<List<IntPoint>>> Checkrally(List<List<List<IntPoint>>> orig, double tolerance)
        {
            List<List<List<IntPoint>>> returnpoly = new List<List<List<IntPoint>>>();

            List<List<List<IntPoint>>> copy = new List<List<List<IntPoint>>>();
            List<List<List<IntPoint>>> allcombine = new List<List<List<IntPoint>>>();
            for (int i = 0; i < orig.Count; i++)
            {
                copy.Add(orig[i]);
            }
            for (int i = 0; i < copy.Count; i++)
            {
                returnpoly.Add(copy[i]);
            }


            for (int i = 0; i < copy.Count; i++)
            {
                for (int j = 0; j < copy[i].Count; j++)
                {
                    for (int s = 0; s < returnpoly.Count; s++)
                    {
                        for (int p = 0; p < returnpoly[s].Count; p++)
                        {
                            // i and s index the same groups in the same order, since copy and
                            // returnpoly are unchanged until the merge, so i != s excludes
                            // comparing a group with itself.
                            if (i != s && Isintolerance(copy[i][j], returnpoly[s][p], tolerance))
                            {
                                List<List<IntPoint>> combinationarry = new List<List<IntPoint>>();
                                for (int a = 0; a < copy[i].Count; a++)
                                {
                                    combinationarry.Add(copy[i][a]);
                                }

                                for (int a = 0; a < returnpoly[s].Count; a++)
                                {
                                    combinationarry.Add(returnpoly[s][a]);
                                }
                                allcombine.Add(combinationarry);

                                // The higher index is removed first so the lower index still
                                // points at its intended group.
                                if (i > s)
                                {
                                    copy.RemoveAt(i);
                                    copy.RemoveAt(s);
                                }
                                else
                                {
                                    copy.RemoveAt(s);
                                    copy.RemoveAt(i);

                                }
                                for (int a = 0; a < copy.Count; a++)
                                {
                                    allcombine.Add(copy[a]);
                                }
                                return allcombine;

                            }
                        }

                    }
                }
            }
            return returnpoly;

        }
        /// <summary>
        /// Compares only the first point of each polygon and is true when their Euclidean distance
        /// is strictly below four times tolerance; the multiplication changes only this local copy.
        /// Example: (0,0) and (3,4) are 5 apart, so tolerance 1.5 (limit 6) matches and 1.25 (limit
        /// 5) does not. Both lists need at least one point, or indexing [0] throws.
        /// </summary>
        private bool Isintolerance(List<IntPoint> a, List<IntPoint> b, double tolerance)
        {
            tolerance *= 4;
            long ax = a[0].X;
            long ay = a[0].Y;
            long bx = b[0].X;
            long by = b[0].Y;

            long lx = ax - bx;
            long ly = ay - by;

            double hossz = Math.Pow(lx, 2) + Math.Pow(ly, 2);
            hossz = Math.Sqrt(hossz);

            if (hossz < tolerance)
            {
                // Every match is also written to the console with its distance.
                Console.WriteLine("match" + hossz);
                return true;
            }
            return false;
        }
    }
}
