/*
 * Turns groups of integer polygons (ClipperLib IntPoint) and lists of drill points into G-code
 * text for a milling machine. The program is kept in code and shown in mainform.Codeview. Each
 * generator clears code and writes an absolute-mode, feed and spindle-on header. It then emits
 * moves whose XY are converted by dividing by mainform.cif.reader.mscale after subtracting the
 * origin, and ends with spindle stop and program end. Createcode dispatches polygon input by
 * operation mode, while the drill generators are called directly. Savecodetofile writes the
 * current code, first cutting it to linelimit lines when license is false.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.IO;
using ClipperLib;
using DXFImporter;

namespace FENBENOR
{
    public class Codegen
    {
        /// <summary>
        /// Milliseconds each generator sleeps every time its shared loop counter reaches 100; the
        /// counter is bumped at every loop level, so long jobs pause regularly.
        /// </summary>
        private int sleptime = 10;
        /// <summary>
        /// Number of program lines kept by Checklic when license is false.
        /// </summary>
        private int linelimit = 250;
        public bool license; //The license status  



        /// <summary>
        /// Supplies the output text box and the scale and origin (cif.reader.mscale, cif.originX,
        /// cif.originY) used for every XY coordinate.
        /// </summary>
        public Form1 mainform;
        /// <summary>
        /// Last generated program; each Create method rebuilds it from empty, and Savecodetofile
        /// writes it after Checklic may have shortened it.
        /// </summary>
        public string code;

        /// <summary>
        /// Rounds to 6 decimal places with Math.Round's default midpoint-to-even rule; used on XY
        /// coordinates and a few Z words, while most Z and feed values are written as the raw
        /// double.
        /// </summary>
        private double rnd(double val)
        {
            return Math.Round(val, 6);

        }
        /// <summary>
        /// Mode 3 goes to Createpocket, mode 4 returns without touching code or the view, and any
        /// other value goes to Createcutcode.
        /// </summary>
        public void Createcode(List<List<List<IntPoint>>> outpolysarray, double startdepth, double cutdepth, double depthperpass, double safeZ, double feedrate, double plungerate, double spindlespeed, int operationmode)
        {
            if (operationmode == 3)//Pocket mode
            {
                Createpocket(outpolysarray, startdepth, cutdepth, depthperpass, safeZ, feedrate, plungerate, spindlespeed);
                return;
            }
            if (operationmode == 4)//Drill mode
            {
                return;
            }
            Createcutcode(outpolysarray, startdepth, cutdepth, depthperpass, safeZ, feedrate, plungerate, spindlespeed);
        }
        public void Createpocket(List<List<List<IntPoint>>> outpolysArray, double startdepth, double cutdepth, double depthperpass, double safeZ, double feedrate, double plungerate, double spindlespeed)
        {
            // The step is made positive and capped at the full depth magnitude, which takes
            // cutdepth as negative: cut -2 with step -5 becomes 5, then 2.
            if (depthperpass < 0)
            {
                depthperpass = -depthperpass;
            }
            if (depthperpass > -cutdepth)
            {
                depthperpass = -cutdepth;
            }
            // Z of the last emitted move, used to decide whether a plunge is needed before a path.
            double lastZ = 0;
            mainform.Codeview.Text = "";
            code = "";
            code += "G90" + Environment.NewLine;
            code += "F" + feedrate + Environment.NewLine;
            code += "M3 S" + spindlespeed + Environment.NewLine;
            code += "G0 Z" + safeZ + Environment.NewLine;
            // Current level; it starts at startdepth itself, so the first pass is cut at the start
            // height.
            double maxZ = startdepth;
            Boolean lastturn = false;
            int sleptcounter = 0;
            // Each iteration is one depth level applied to all groups, so every group is cleared
            // at a level before any group goes deeper.
            while (true)
            {
                sleptcounter++;
                if (sleptcounter >= 100)
                {
                    Thread.Sleep(sleptime);
                    sleptcounter = 0;
                }
                for (int groupind = 0; groupind < outpolysArray.Count; groupind++)
                {
                    sleptcounter++;
                    if (sleptcounter >= 100)
                    {
                        Thread.Sleep(sleptime);
                        sleptcounter = 0;
                    }
                    // Every group starts as retracted, so its first path gets a rapid G0 and a
                    // plunge.
                    lastZ = safeZ;
                    int pathscount = outpolysArray[groupind].Count;
                    // lastidxes[j] is the last point index of path j; an empty path gives -1.
                    int[] lastidxes = new int[outpolysArray[groupind].Count];
                    for (int j = 0; j < pathscount; j++)
                    {
                        lastidxes[j] = outpolysArray[groupind][j].Count - 1;
                        sleptcounter++;
                        if (sleptcounter >= 100)
                        {
                            Thread.Sleep(sleptime);
                            sleptcounter = 0;
                        }
                    }
                    for (int j = 0; j < pathscount; j++)
                    {
                        sleptcounter++;
                        if (sleptcounter >= 100)
                        {
                            Thread.Sleep(sleptime);
                            sleptcounter = 0;
                        }
                        // Only a group's first path is reached by rapid; after its plunge lastZ
                        // equals maxZ, so later paths are linked by G1 feed moves and the tool
                        // stays down between paths of one group.
                        if (lastZ == safeZ)
                        {
                            code += "G0 X" + rnd((double)outpolysArray[groupind][j][0].X / mainform.cif.reader.mscale - mainform.cif.originX / mainform.cif.reader.mscale) + " Y" + rnd((double)outpolysArray[groupind][j][0].Y / mainform.cif.reader.mscale - mainform.cif.originY / mainform.cif.reader.mscale) + Environment.NewLine;
                        }
                        else
                        {
                            code += "G1 X" + rnd((double)outpolysArray[groupind][j][0].X / mainform.cif.reader.mscale - mainform.cif.originX / mainform.cif.reader.mscale) + " Y" + rnd((double)outpolysArray[groupind][j][0].Y / mainform.cif.reader.mscale - mainform.cif.originY / mainform.cif.reader.mscale) + Environment.NewLine;
                        }
                        // Plunges at plungerate and then restores feedrate; since lastZ then
                        // equals maxZ, later paths in the group skip this.
                        if (lastZ != maxZ)//If it`s under the cutting depth make the move go down
                        {
                            code += "F" + plungerate + Environment.NewLine;
                            code += "G1 Z" + maxZ + Environment.NewLine;
                            code += "F" + feedrate + Environment.NewLine;
                            lastZ = maxZ;
                        }
                        int lastpoint = -1;
                        // Traces every point of the path in order, and the step after the loop
                        // closes the outline back to point 0.
                        for (int i = 0; i <= lastidxes[j]; i++)
                        {
                            sleptcounter++;
                            if (sleptcounter >= 100)
                            {
                                Thread.Sleep(sleptime);
                                sleptcounter = 0;
                            }
                            code += "G1 X" + rnd((double)outpolysArray[groupind][j][i].X / mainform.cif.reader.mscale - mainform.cif.originX / mainform.cif.reader.mscale) + " Y" + rnd((double)outpolysArray[groupind][j][i].Y / mainform.cif.reader.mscale - mainform.cif.originY / mainform.cif.reader.mscale) + Environment.NewLine;
                            lastpoint = i;
                        }
                        // The closing move is written only if the loop emitted at least one point.
                        if (lastpoint != -1)
                        {
                            code += "G1 X" + rnd((double)outpolysArray[groupind][j][0].X / mainform.cif.reader.mscale - mainform.cif.originX / mainform.cif.reader.mscale) + " Y" + rnd((double)outpolysArray[groupind][j][0].Y / mainform.cif.reader.mscale - mainform.cif.originY / mainform.cif.reader.mscale) + Environment.NewLine;
                        }
                    }
                    // Retract after each group, so the rapid to the next group's start happens
                    // above the work.
                    code += "G0 Z" + safeZ + Environment.NewLine;
                    lastZ = safeZ;
                }
                // Exits after a pass at cutdepth; otherwise lowers by one step, clamps to cutdepth
                // and marks that pass as the last. E.g. start 0, cut -3, step 1.2 gives passes at
                // 0, -1.2, -2.4 and -3, where -3.6 was clamped.
                if (maxZ == cutdepth) break;
                if (lastturn) break;
                maxZ -= depthperpass;
                if (maxZ <= cutdepth)
                {
                    maxZ = cutdepth;
                    lastturn = true;
                }
            }
            // M5 stops the spindle and M30 ends the program.
            code += "M5 M30" + Environment.NewLine;
            mainform.Codeview.Text = code;
        }
        /// <summary>
        /// Unlike pocketing, takes each path to full depth before the next one: per path it
        /// retracts, rapids to the first point, then repeats the closed outline at each level.
        /// </summary>
        public void Createcutcode(List<List<List<IntPoint>>> outpolysArray, double startdepth, double cutdepth, double depthperpass, double safeZ, double feedrate, double plungerate, double spindlespeed)
        {
            // Same step normalisation as in Createpocket: the step is made positive and capped at
            // the full depth magnitude.
            if (depthperpass < 0)
            {
                depthperpass = -depthperpass;
            }
            if (depthperpass > -cutdepth)
            {
                depthperpass = -cutdepth;
            }
            mainform.Codeview.Text = "";
            code = "";
            code += "G90" + Environment.NewLine;
            code += "F" + feedrate + Environment.NewLine;
            code += "M3 S" + spindlespeed + Environment.NewLine;
            int sleptcounter = 0;
            for (int groupind = 0; groupind < outpolysArray.Count; groupind++)
            {
                sleptcounter++;
                if (sleptcounter >= 100)
                {
                    Thread.Sleep(sleptime);
                    sleptcounter = 0;
                }
                double maxZ = startdepth;
                int pathscount = outpolysArray[groupind].Count;
                int[] lastidxes = new int[outpolysArray[groupind].Count];
                for (int j = 0; j < pathscount; j++)
                {
                    lastidxes[j] = outpolysArray[groupind][j].Count - 1;
                    sleptcounter++;
                    if (sleptcounter >= 100)
                    {
                        Thread.Sleep(sleptime);
                        sleptcounter = 0;
                    }
                }
                for (int j = 0; j < pathscount; j++)
                {
                    sleptcounter++;
                    if (sleptcounter >= 100)
                    {
                        Thread.Sleep(sleptime);
                        sleptcounter = 0;
                    }
                    code += "G0 Z" + safeZ + Environment.NewLine;
                    code += "G0 X" + rnd((double)outpolysArray[groupind][j][0].X / mainform.cif.reader.mscale - mainform.cif.originX / mainform.cif.reader.mscale) + " Y" + rnd((double)outpolysArray[groupind][j][0].Y / mainform.cif.reader.mscale - mainform.cif.originY / mainform.cif.reader.mscale) + Environment.NewLine;
                    Boolean lastturn = false;
                    maxZ = startdepth;
                    // If startdepth is below cutdepth the test fails at once and the path gets
                    // only the retract and rapid. E.g. start -1, cut -2, step 0.4 cuts at -1,
                    // -1.4, -1.8 and -2, since -2.2 is clamped to -2.
                    while (maxZ >= cutdepth)
                    {
                        code += "F" + plungerate + Environment.NewLine;
                        code += "G1 Z" + maxZ + Environment.NewLine;
                        code += "F" + feedrate + Environment.NewLine;
                        int lastpoint = -1;
                        for (int i = 0; i <= lastidxes[j]; i++)
                        {
                            sleptcounter++;
                            if (sleptcounter >= 100)
                            {
                                Thread.Sleep(sleptime);
                                sleptcounter = 0;
                            }
                            code += "G1 X" + rnd((double)outpolysArray[groupind][j][i].X / mainform.cif.reader.mscale - mainform.cif.originX / mainform.cif.reader.mscale) + " Y" + rnd((double)outpolysArray[groupind][j][i].Y / mainform.cif.reader.mscale - mainform.cif.originY / mainform.cif.reader.mscale) + Environment.NewLine;
                            lastpoint = i;
                        }
                        if (lastpoint != -1)
                        {
                            code += "G1 X" + rnd((double)outpolysArray[groupind][j][0].X / mainform.cif.reader.mscale - mainform.cif.originX / mainform.cif.reader.mscale) + " Y" + rnd((double)outpolysArray[groupind][j][0].Y / mainform.cif.reader.mscale - mainform.cif.originY / mainform.cif.reader.mscale) + Environment.NewLine;
                        }
                        // lastturn exits after the clamped pass; the equality test exits when a
                        // plain step lands exactly on cutdepth.
                        if (lastturn) break;
                        if (maxZ == cutdepth) break;
                        maxZ -= depthperpass;
                        if (maxZ <= cutdepth)
                        {
                            maxZ = cutdepth;
                            lastturn = true;
                        }
                    }
                }
                code += "G0 Z" + safeZ + Environment.NewLine;
            }
            code += "M5 M30" + Environment.NewLine;
            mainform.Codeview.Text = code;
        }
        /// <summary>
        /// Each point gets a rapid over it and a rapid down to startdepth, then one G73
        /// peck-drilling cycle with R at startdepth, Z at cutdepth and Q as the peck step, then a
        /// retract to safeZ.
        /// </summary>
        public void Createdrillcode(List<DXFreader.Drilldatas> drillpoints, double startdepth, double cutdepth, double depthperpass, double safeZ, double feedrate, double plungerate, double spindlespeed)
        {
            if (depthperpass < 0)
            {
                depthperpass = -depthperpass;
            }
            if (depthperpass > -cutdepth)
            {
                depthperpass = -cutdepth;
            }
            mainform.Codeview.Text = "";
            code = "";
            code += "G90" + Environment.NewLine;
            code += "F" + feedrate + Environment.NewLine;
            code += "M3 S" + spindlespeed + Environment.NewLine;
            int sleptcounter = 0;
            code += "G0 Z" + safeZ + Environment.NewLine;
            for (int i = 0; i < drillpoints.Count; i++)
            {
                sleptcounter++;
                if (sleptcounter >= 100)
                {
                    Thread.Sleep(sleptime);
                    sleptcounter = 0;
                }
                // Same scale-and-origin conversion, rounded once and reused in both the
                // positioning move and the cycle; e.g. X 15000, originX 5000, mscale 1000 gives
                // 10.
                double tmp1 = drillpoints[i].X;
                tmp1 = tmp1 / mainform.cif.reader.mscale - mainform.cif.originX / mainform.cif.reader.mscale;
                tmp1 = rnd(tmp1);
                double tmp2 = drillpoints[i].Y;
                tmp2 = tmp2 / mainform.cif.reader.mscale - mainform.cif.originY / mainform.cif.reader.mscale;
                tmp2 = rnd(tmp2);
                code += "G0 X" + tmp1 + " Y " + tmp2 + Environment.NewLine;
                code += "G0 Z" + startdepth + Environment.NewLine;
                code += "G73 X" + tmp1 + " Y " + tmp2 + " R" + rnd(startdepth) + " Z" + rnd(cutdepth) + " Q" + rnd(depthperpass) + Environment.NewLine;
                code += "G0 Z" + safeZ + Environment.NewLine;
            }
            code += "M5 M30" + Environment.NewLine;
            mainform.Codeview.Text = code;
        }
        /// <summary>
        /// Helical boring: for each circle wide enough for the tool, spirals the tool down on full
        /// counterclockwise arcs around the hole centre.
        /// </summary>
        public void Createspiraldrillcode(List<DXFreader.Drilldatas> drillpoints, double startdepth, double cutdepth, double depthperpass, double safeZ, double feedrate, double plungerate, double spindlespeed, double tooldia)
        {
            // Raising startdepth to cutdepth keeps the depth span startdepth - cutdepth from going
            // negative.
            if (startdepth < cutdepth)//Just check it
            {
                startdepth = cutdepth;
            }
            if (depthperpass < 0)
            {
                depthperpass = -depthperpass;
            }
            if (depthperpass > -cutdepth)
            {
                depthperpass = -cutdepth;
            }
            mainform.Codeview.Text = "";
            code = "";
            code += "G90" + Environment.NewLine;
            code += "F" + feedrate + Environment.NewLine;
            code += "M3 S" + spindlespeed + Environment.NewLine;
            int sleptcounter = 0;
            // Rounds the step so the depth divides evenly: count = whole steps that fit, then step
            // = depth / count, e.g. start 0, cut -3, step 1.2 gives count 2 and step 1.5. A depth
            // less than one step is cut in one step.
            decimal maxdepth = (decimal)(int)((startdepth - cutdepth) / depthperpass);
            if (maxdepth != 0)
            {
                maxdepth = (decimal)(startdepth - cutdepth) / maxdepth;
            }
            else
            {
                maxdepth = (decimal)(startdepth - cutdepth);
            }
            code += "G0 Z" + safeZ + Environment.NewLine;
            for (int i = 0; i < drillpoints.Count; i++)
            {
                sleptcounter++;
                if (sleptcounter >= 100)
                {
                    Thread.Sleep(sleptime);
                    sleptcounter = 0;
                }
                // Hole diameter in output units; holes narrower than tooldia are skipped with no
                // output at all.
                double diametertocut = (double)drillpoints[i].radius * 2 / mainform.cif.reader.mscale;
                if (tooldia <= diametertocut)
                {
                    double tmp1 = drillpoints[i].X;
                    tmp1 = tmp1 / mainform.cif.reader.mscale - mainform.cif.originX / mainform.cif.reader.mscale;
                    double tmp2 = drillpoints[i].Y;
                    tmp2 = tmp2 / mainform.cif.reader.mscale - mainform.cif.originY / mainform.cif.reader.mscale;
                    // Radius of the circle the tool centre follows, (hole diameter - tool
                    // diameter) / 2; e.g. radius 3000, mscale 1000, tool 2 gives (6 - 2) / 2 = 2.
                    double IDistance = ((double)(drillpoints[i].radius * 2) / mainform.cif.reader.mscale - tooldia) / 2;
                    // The helix starts I left of the hole's centre, so the arcs are centred on it.
                    double gotox = tmp1 - IDistance;
                    gotox = rnd(gotox);
                    double gotoy = tmp2;
                    gotoy = rnd(gotoy);
                    // Held as decimal, so steps such as 1.5 subtract exactly and Zheight can land
                    // on cutdepth without drift.
                    decimal Zheight = (decimal)startdepth;
                    code += "G0 X" + gotox + " Y " + gotoy + Environment.NewLine;
                    code += "G0 Z" + startdepth + Environment.NewLine;
                    while (Zheight >= (decimal)cutdepth)
                    {
                        sleptcounter++;
                        if (sleptcounter >= 100)
                        {
                            Thread.Sleep(sleptime);
                            sleptcounter = 0;
                        }
                        Zheight -= maxdepth;
                        if (Zheight < (decimal)cutdepth)
                        {
                            Zheight = (decimal)cutdepth;
                        }
                        // IDistance 0 means the tool equals the hole, so no arc is possible; a G73
                        // peck at the centre cuts the hole instead and the loop ends after one
                        // pass.
                        if (IDistance != 0)
                        {
                            code += "G03 X" + gotox + " Y " + gotoy + " I" + IDistance + " J0 Z" + rnd((double)Zheight) + Environment.NewLine;
                        }
                        else
                        {
                            code += "G00 X" + gotox + " Y " + gotoy + Environment.NewLine;
                            code += "G73 X" + gotox + " Y " + gotoy + " R" + rnd(startdepth) + " Z" + rnd(cutdepth) + " Q" + rnd(depthperpass) + Environment.NewLine;
                            break;
                        }
                        // At cutdepth an extra full circle is cut at constant Z after the ramping
                        // turn. It is skipped when maxdepth is 0 (start equals cut depth), where
                        // the single arc already ran at cutdepth.
                        if (Zheight <= (decimal)cutdepth)
                        {
                            Zheight = (decimal)cutdepth;
                            if (maxdepth != 0)
                            {
                                code += "G03 X" + gotox + " Y " + gotoy + " I" + IDistance + " J0 Z" + Zheight + Environment.NewLine;
                            }
                            break;

                        }
                    }
                    code += "G0 Z" + safeZ + Environment.NewLine;
                }
            }
            code += "G0 Z" + safeZ + Environment.NewLine;
            code += "M5 M30" + Environment.NewLine;
            mainform.Codeview.Text = code;
        }
        /// <summary>
        /// Writes only when a program exists. Checklic runs first and may replace code itself, so
        /// later saves also get the shortened text. StreamWriter creates the file or overwrites it.
        /// </summary>
        public void Savecodetofile(string path)
        {
            if (code != null && code != "")
            {
                Checklic();
                StreamWriter tmpfile = new StreamWriter(path);
                tmpfile.Write(code);
                tmpfile.Flush();
                tmpfile.Close();
            }
        }
        /// <summary>
        /// With license true nothing changes. Otherwise it keeps the first linelimit lines; if the
        /// text did not end within them, code becomes those lines plus spindle stop, program end
        /// and two parenthesised G-code comment lines noting the cut.
        /// </summary>
        private void Checklic()
        {
            string newcode = "";
            string oneline = "";
            StringReader reader = new StringReader(code);
            bool morelines = true;
            if (license == false)
            {
                for (int i = 0; i < linelimit; i++)
                {
                    oneline = reader.ReadLine();
                    if (oneline != null)
                    {
                        newcode += oneline + Environment.NewLine;
                    }
                    else
                    {
                        morelines = false;
                        break;
                    }
                }
                // morelines turns false only when ReadLine returns null within the first linelimit
                // reads.
                if (morelines == true)
                {
                    code = newcode;
                    code += "M5 M30" + Environment.NewLine;
                    code += "(Unlicensed software limit reached at line" + linelimit + ".)" + Environment.NewLine;
                    code += "(To code is cut here...)" + Environment.NewLine;
                }
            }
        }
    }
}
