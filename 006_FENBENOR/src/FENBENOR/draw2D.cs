/*
 * Draws layers, toolpaths, drill points and a ruler onto an off-screen bitmap the size of the
 * form's pb4 picture box, then shows it there. initscreen must run first: it creates the bitmap
 * and stores the drawing bounds. All drawing methods except draw and test use those bounds to fit
 * and centre the geometry. Each of those methods flips the bitmap vertically, draws with Y growing
 * upward and flips it back, so several calls can be layered on the same bitmap. sendimage hands
 * the finished bitmap to pb4.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using ClipperLib;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace FENBENOR
{
    public class draw2D
    {
        /// <summary>
        /// The current canvas; initscreen replaces it and sendimage displays it.
        /// </summary>
        public System.Drawing.Image bmp1;
        int screensizeX;
        int screensizeY;

        public Form1 mainform;

        /// <summary>
        /// Drawing bounds in polygon units, set by initscreen and shared by every scaled drawing
        /// method.
        /// </summary>
        int maxX;
        int maxY;
        int minX;
        int minY;

        /// <summary>
        /// A new white bitmap discards everything drawn before, and the bounds passed in set the
        /// scale of all later drawings.
        /// </summary>
        public void initscreen(int minX, int maxX, int minY, int maxY)
        {

            screensizeX = mainform.pb4.Width;
            screensizeY = mainform.pb4.Height;
            bmp1 = new Bitmap(screensizeX, screensizeY, System.Drawing.Imaging.PixelFormat.Format32bppPArgb);
            using (Graphics graphics = Graphics.FromImage(bmp1))
            using (SolidBrush white = new SolidBrush(Color.White))
                graphics.FillRectangle(white, 0, 0, bmp1.Width, bmp1.Height);
            this.minX = minX;
            this.maxX = maxX;
            this.minY = minY;
            this.maxY = maxY;
        }
        /// <summary>
        /// Unlike the other methods, it ignores the stored bounds and any zoom: offset is added to
        /// both axes and every coordinate is divided by a fixed 600.
        /// </summary>
        public void draw(layer imp, float offset, Color linecol, int linewidth)
        {
            // Rotate180FlipX amounts to a vertical flip; doing it before and after drawing makes Y
            // point up while drawing and leaves the bitmap upright afterwards.
            bmp1.RotateFlip(RotateFlipType.Rotate180FlipX);
            float magpost = 600;
            GraphicsPath gp = new GraphicsPath();
            gp.Reset();
            for (int i = 0; i < imp.line.Length; i++)
            {
                float X1 = ((imp.line[i].X1) + offset);
                float Y1 = ((imp.line[i].Y1) + offset);
                float X2 = ((imp.line[i].X2) + offset);
                float Y2 = ((imp.line[i].Y2) + offset);
                gp.AddLine(X1 / magpost, Y1 / magpost, X2 / magpost, Y2 / magpost);
                // Closing the figure after each line keeps the segments apart, so the path does
                // not join one line to the next.
                gp.CloseFigure();
            }
            Graphics graphics = Graphics.FromImage(bmp1);
            Pen p = new Pen(linecol, linewidth);
            graphics.DrawPath(p, gp);
            bmp1.RotateFlip(RotateFlipType.Rotate180FlipX);
        }
        /// <summary>
        /// Draws each line of the layer separately using the shared fit-to-screen scale; a layer
        /// with no lines leaves the bitmap untouched.
        /// </summary>
        public void drawopenpath(layer imp, float offset, Color linecol, int linewidth, float Zoomin)
        {

            if (imp.line.Length > 0)
            {
                // The usable area is two pixels smaller than the picture box in each direction.
                int screenX = screensizeX - 2;
                int screenY = screensizeY - 2;
                float xlength = Math.Abs(maxX - minX);
                float ylength = Math.Abs(maxY - minY);
                float xrat = xlength / screenX;
                float yrat = ylength / screenY;
                float placex = 0;
                float placey = 0;
                float temprat = 1;
                //Zoom on drawing
                if (xrat >= yrat)
                {
                    // The axis needing more units per pixel sets the scale, so the whole drawing
                    // fits, and Zoomin multiplies units per pixel, so values above 1 shrink it.
                    // E.g. 800x600 usable pixels and bounds of 4000 by 2000 give xrat 5 and yrat
                    // 3.33; with Zoomin 1, temprat is 5, placex is 0 and placey is 300 - 200 =
                    // 100.
                    temprat = xrat * Zoomin;
                    placey = (screenY) / 2 - ((ylength / 2) / temprat);
                    placex = (screenX / 2) - ((xlength / 2) / temprat);

                }

                if (xrat < yrat)
                {
                    temprat = yrat * Zoomin;
                    placex = (screenX / 2) - ((xlength / 2) / temprat);
                    placey = (screenY) / 2 - ((ylength / 2) / temprat);
                }

                // Subtracting min / temprat moves the minimum corner onto the centred offset, so
                // any point maps to place + value / temprat.
                placex = placex - (minX / temprat);
                placey = placey - (minY / temprat);



                // From here on, drawing follows the same flip, draw and flip-back order as draw.
                bmp1.RotateFlip(RotateFlipType.Rotate180FlipX);

                Pen p = new Pen(linecol, linewidth);



                Graphics graphics = Graphics.FromImage(bmp1);


                for (int i = 0; i < imp.line.Length; i++)
                {

                    graphics.DrawLine(p, placex + imp.line[i].X1 / temprat, placey + imp.line[i].Y1 / temprat, placex + imp.line[i].X2 / temprat, placey + imp.line[i].Y2 / temprat);
                  
                }


                bmp1.RotateFlip(RotateFlipType.Rotate180FlipX);
            }

        }
        /// <summary>
        /// Draws a fixed red diagonal in raw bitmap pixels, without the flip or scaling used
        /// elsewhere.
        /// </summary>
        public void test()
        {

            Pen p = new Pen(Color.Red, 3);
            p.EndCap = System.Drawing.Drawing2D.LineCap.Round;
            p.StartCap = System.Drawing.Drawing2D.LineCap.Round;
            p.LineJoin = System.Drawing.Drawing2D.LineJoin.Round;
            p.DashCap = System.Drawing.Drawing2D.DashCap.Round;



            Graphics graphics = Graphics.FromImage(bmp1);
            graphics.DrawLine(p, 0, 0, 500, 500);
        }
        public void sendimage()
        {
            // The previous image is disposed unless it is this same bitmap, so repeated redraws do
            // not keep old bitmaps alive.
            Image shown = mainform.pb4.Image;
            mainform.pb4.Image = bmp1;
            if (shown != null && shown != bmp1)
                shown.Dispose();
        }
        /// <summary>
        /// Draws each polygon as a closed outline with round-capped pens, using the same fit,
        /// centre and flip steps as drawopenpath.
        /// </summary>
        public void drawclosedpath(List<List<IntPoint>> outpolys, Color linecol, float linewidth, float Zoomin)
        {



            int screenX = screensizeX - 2;
            int screenY = screensizeY - 2;
            // These lengths are ints, so ylength / 2 and screenY / 2 below are truncated before
            // the float division.
            int xlength = Math.Abs(maxX - minX);
            int ylength = Math.Abs(maxY - minY);
            float xrat = (float)xlength / screenX;
            float yrat = (float)ylength / screenY;
            float placex = 0;
            float placey = 0;
            float temprat = 1;
            //Zoom on drawing
            if (xrat >= yrat)
            {
                temprat = xrat * Zoomin;
                placey = screenY / 2 - (ylength / 2) / temprat;
                placex = screenX / 2 - (xlength / 2) / temprat;

            }

            if (xrat < yrat)
            {
                temprat = yrat * Zoomin;
                placex = screenX / 2 - (xlength / 2) / temprat;
                placey = screenY / 2 - (ylength / 2) / temprat;
            }


            // linewidth arrives in polygon units; dividing by temprat and doubling gives the
            // stroke width in pixels, e.g. 1000 at temprat 5 gives 400 px.
            linewidth = linewidth / temprat * 2;

            placex = placex - (minX / temprat);
            placey = placey - (minY / temprat);



            bmp1.RotateFlip(RotateFlipType.Rotate180FlipX);

            // Round caps and joins let thick strokes overlap smoothly where segments meet.
            Pen p = new Pen(linecol, linewidth);
            p.EndCap = System.Drawing.Drawing2D.LineCap.Round;
            p.StartCap = System.Drawing.Drawing2D.LineCap.Round;
            p.LineJoin = System.Drawing.Drawing2D.LineJoin.Round;
            p.DashCap = System.Drawing.Drawing2D.DashCap.Round;
            

            Graphics graphics = Graphics.FromImage(bmp1);



            int polylength = outpolys.Count;
            // Each segment count is one less than the point count; an empty polygon yields -1 and
            // draws nothing.
            int[] pslength = new int[outpolys.Count];
            for (int i = 0; i < polylength; i++)
            {
                pslength[i] = outpolys[i].Count - 1;
            }

            for (int i = 0; i < polylength; i++)
            {
                int startpoint = -1;

                for (int j = 0; j < pslength[i]; j++)
                {


                    graphics.DrawLine(p, placex + outpolys[i][j].X / temprat, placey + outpolys[i][j].Y / temprat, placex + outpolys[i][j + 1].X / temprat, placey + outpolys[i][j + 1].Y / temprat);

                    startpoint = j;
                }

                // The closing segment from the last point back to the first is drawn only if at
                // least one segment was drawn, so a polygon with a single point draws nothing.
                if (startpoint != -1)
                {
                    graphics.DrawLine(p, placex + outpolys[i][0].X / temprat, placey + outpolys[i][0].Y / temprat, placex + outpolys[i][outpolys[i].Count - 1].X / temprat, placey + outpolys[i][outpolys[i].Count - 1].Y / temprat);
                }
            }



            bmp1.RotateFlip(RotateFlipType.Rotate180FlipX);
        }
        /// <summary>
        /// Draws the moves between consecutive polygons by joining the first point of each to the
        /// first point of the next, in list order.
        /// </summary>
        public void drawconnections(List<List<IntPoint>> outpolys, Color linecol, float linewidth, float Zoomin)
        {



            int screenX = screensizeX - 2;
            int screenY = screensizeY - 2;
            int xlength = Math.Abs(maxX - minX);
            int ylength = Math.Abs(maxY - minY);
            float xrat = (float)xlength / screenX;
            float yrat = (float)ylength / screenY;
            float placex = 0;
            float placey = 0;
            float temprat = 1;
            //Zoom on drawing
            if (xrat >= yrat)
            {
                temprat = xrat * Zoomin;
                placey = screenY / 2 - (ylength / 2) / temprat;
                placex = screenX / 2 - (xlength / 2) / temprat;

            }

            if (xrat < yrat)
            {
                temprat = yrat * Zoomin;
                placex = screenX / 2 - (xlength / 2) / temprat;
                placey = screenY / 2 - (ylength / 2) / temprat;
            }


            linewidth = linewidth / temprat * 2;

            placex = placex - (minX / temprat);
            placey = placey - (minY / temprat);



            bmp1.RotateFlip(RotateFlipType.Rotate180FlipX);

            Pen p = new Pen(linecol, linewidth);
            p.EndCap = System.Drawing.Drawing2D.LineCap.Round;
            p.StartCap = System.Drawing.Drawing2D.LineCap.Round;
            p.LineJoin = System.Drawing.Drawing2D.LineJoin.Round;
            p.DashCap = System.Drawing.Drawing2D.DashCap.Round;

            Graphics graphics = Graphics.FromImage(bmp1);

            // With fewer than two polygons the loop does not run; each polygon it reaches needs at
            // least one point.
            if (outpolys.Count > 0)
            {
                for (int i = 0; i < outpolys.Count - 1; i++)
                {
                    graphics.DrawLine(p, placex + outpolys[i][0].X / temprat, placey + outpolys[i][0].Y / temprat, placex + outpolys[i + 1][0].X / temprat, placey + outpolys[i + 1][0].Y / temprat);
                }

            }



            bmp1.RotateFlip(RotateFlipType.Rotate180FlipX);
        } 
        /// <summary>
        /// For pocket passes, joins the first point of the last ring of each pass to the first
        /// point of the first ring of the next pass.
        /// </summary>
        public void drawpocketconnections(List<List<List<IntPoint>>> outpolys, Color linecol, float linewidth, float Zoomin)
        {



            int screenX = screensizeX - 2;
            int screenY = screensizeY - 2;
            int xlength = Math.Abs(maxX - minX);
            int ylength = Math.Abs(maxY - minY);
            float xrat = (float)xlength / screenX;
            float yrat = (float)ylength / screenY;
            float placex = 0;
            float placey = 0;
            float temprat = 1;
            //Zoom on drawing
            if (xrat >= yrat)
            {
                temprat = xrat * Zoomin;
                placey = screenY / 2 - (ylength / 2) / temprat;
                placex = screenX / 2 - (xlength / 2) / temprat;

            }

            if (xrat < yrat)
            {
                temprat = yrat * Zoomin;
                placex = screenX / 2 - (xlength / 2) / temprat;
                placey = screenY / 2 - (ylength / 2) / temprat;
            }


            linewidth = linewidth / temprat * 2;

            placex = placex - (minX / temprat);
            placey = placey - (minY / temprat);



            bmp1.RotateFlip(RotateFlipType.Rotate180FlipX);

            Pen p = new Pen(linecol, linewidth);
            p.EndCap = System.Drawing.Drawing2D.LineCap.Round;
            p.StartCap = System.Drawing.Drawing2D.LineCap.Round;
            p.LineJoin = System.Drawing.Drawing2D.LineJoin.Round;
            p.DashCap = System.Drawing.Drawing2D.DashCap.Round;

            Graphics graphics = Graphics.FromImage(bmp1);

            // With two or more passes, each pass must hold at least one ring with at least one
            // point, because both the last and the first ring are indexed.
            if (outpolys.Count > 0)
            {
                for (int i = 0; i < outpolys.Count - 1; i++)
                {
                    graphics.DrawLine(p, placex + outpolys[i][outpolys[i].Count - 1][0].X / temprat, placey + outpolys[i][outpolys[i].Count - 1][0].Y / temprat, placex + outpolys[i + 1][0][0].X / temprat, placey + outpolys[i + 1][0][0].Y / temprat);
                }

            }



            bmp1.RotateFlip(RotateFlipType.Rotate180FlipX);
        }
        /// <summary>
        /// Marks the corners of the XMin..XMax by YMin..YMax rectangle with crosshairs and labels
        /// two of those corners with coordinates in file units relative to the origin.
        /// </summary>
        public void drawruler(Color linecol, float linewidth, float offset, float Zoomin, double XMin, double YMin, double XMax, double YMax)
        {



            int screenX = screensizeX - 2;
            int screenY = screensizeY - 2;
            int xlength = Math.Abs(maxX - minX);
            int ylength = Math.Abs(maxY - minY);
            float xrat = (float)xlength / screenX;
            float yrat = (float)ylength / screenY;
            float placex = 0;
            float placey = 0;
            float temprat = 1;
            //Zoom on drawing
            if (xrat >= yrat)
            {
                temprat = xrat * Zoomin;
                placey = screenY / 2 - (ylength / 2) / temprat;
                placex = screenX / 2 - (xlength / 2) / temprat;

            }

            if (xrat < yrat)
            {
                temprat = yrat * Zoomin;
                placex = screenX / 2 - (xlength / 2) / temprat;
                placey = screenY / 2 - (ylength / 2) / temprat;
            }

            // The pen width here comes from offset, scaled the same way linewidth is in the other
            // methods.
            linewidth = offset / temprat * 2;

            placex = placex - (minX / temprat);
            placey = placey - (minY / temprat);

            bmp1.RotateFlip(RotateFlipType.Rotate180FlipX);

            Pen p = new Pen(linecol, linewidth);
            p.EndCap = System.Drawing.Drawing2D.LineCap.Round;
            p.StartCap = System.Drawing.Drawing2D.LineCap.Round;
            p.LineJoin = System.Drawing.Drawing2D.LineJoin.Round;


            Graphics graphics = Graphics.FromImage(bmp1);


            graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.SingleBitPerPixelGridFit;
            // Half-length in pixels of each crosshair arm; it stays the same at every zoom.
            float pwidth = 10;

            float posx1 = (float)(XMin / temprat) + placex;
            float posx2 = (float)(XMax / temprat) + placex;
            float posy1 = (float)(YMin / temprat) + placey;
            float posy2 = (float)(YMax / temprat) + placey;


            // Each pair of lines forms a cross at one corner: (XMin,YMin), (XMin,YMax),
            // (XMax,YMax) and (XMax,YMin).
            graphics.DrawLine(p, posx1 - pwidth, posy1, posx1 + pwidth, posy1);
            graphics.DrawLine(p, posx1, posy1 - pwidth, posx1, posy1 + pwidth);

            graphics.DrawLine(p, posx1 - pwidth, posy2, posx1 + pwidth, posy2);
            graphics.DrawLine(p, posx1, posy2 - pwidth, posx1, posy2 + pwidth);

            graphics.DrawLine(p, posx2 - pwidth, posy2, posx2 + pwidth, posy2);
            graphics.DrawLine(p, posx2, posy2 - pwidth, posx2, posy2 + pwidth);

            graphics.DrawLine(p, posx2 - pwidth, posy1, posx2 + pwidth, posy1);
            graphics.DrawLine(p, posx2, posy1 - pwidth, posx2, posy1 + pwidth);

            // The text is drawn after the flip back so it is not mirrored; its positions still
            // come from the coordinates computed in the flipped frame above.
            bmp1.RotateFlip(RotateFlipType.Rotate180FlipX);

            // The labels use the reader's own bounds, not the parameters. Dividing by mscale and
            // subtracting the origin gives file units, e.g. XMin 5000 with originX 2000 and mscale
            // 1000 gives "X3".
            string st1 = "X" + ((mainform.cif.reader.XMin / mainform.cif.reader.mscale) - (mainform.cif.originX / mainform.cif.reader.mscale));
            string st2 = "Y" + ((mainform.cif.reader.YMin / mainform.cif.reader.mscale) - (mainform.cif.originY / mainform.cif.reader.mscale));

            string st3 = "X" + ((mainform.cif.reader.XMax / mainform.cif.reader.mscale) - (mainform.cif.originX / mainform.cif.reader.mscale));
            string st4 = "Y" + ((mainform.cif.reader.YMax / mainform.cif.reader.mscale) - (mainform.cif.originY / mainform.cif.reader.mscale));

            Font font = new Font("Arial", 12);
            // Only st1 is measured, and its size places all four labels.
            SizeF strsize = System.Windows.Forms.TextRenderer.MeasureText(st1, font);

            SolidBrush mybrush = new SolidBrush(Color.Black);
            // X and Y labels stack one and two text heights from their corner: the first pair sits
            // left of the (posx1, posy2) cross, and the second pair sits right of the (posx2,
            // posy1) cross.
            PointF position = new PointF(posx1 - pwidth - (strsize.Width), posy2 - pwidth + (strsize.Height));
            graphics.DrawString(st1, font, mybrush, position);


            position = new PointF(posx1 - pwidth - (strsize.Width), posy2 - pwidth + (2 * strsize.Height));
            graphics.DrawString(st2, font, mybrush, position);

            position = new PointF(posx2 + pwidth, posy1 - 2 * (strsize.Height));
            graphics.DrawString(st3, font, mybrush, position);

            position = new PointF(posx2 + pwidth, posy1 - (strsize.Height));
            graphics.DrawString(st4, font, mybrush, position);

        }

      /// <summary>
      /// Draws each drill point as a circle, with red travel lines joining the points in X order
      /// and a green-yellow cross on each.
      /// </summary>
      public void drawdrills(List<DXFImporter.DXFreader.Drilldatas> drillpoints, Color linecol, float linewidth, float Zoomin)
        {
            // Halving here and then scaling by 2 / temprat makes the circle diameter and pen width
            // linewidth / temprat pixels, e.g. 1000 at temprat 5 gives 200.
            linewidth /= 2;
            int screenX = screensizeX - 2;
            int screenY = screensizeY - 2;
            int xlength = Math.Abs(maxX - minX);
            int ylength = Math.Abs(maxY - minY);
            float xrat = (float)xlength / screenX;
            float yrat = (float)ylength / screenY;
            float placex = 0;
            float placey = 0;
            float temprat = 1;
            //Zoom on drawing
            if (xrat >= yrat)
            {
                temprat = xrat * Zoomin;
                placey = screenY / 2 - (ylength / 2) / temprat;
                placex = screenX / 2 - (xlength / 2) / temprat;

            }

            if (xrat < yrat)
            {
                temprat = yrat * Zoomin;
                placex = screenX / 2 - (xlength / 2) / temprat;
                placey = screenY / 2 - (ylength / 2) / temprat;
            }

            
            linewidth = linewidth / temprat * 2;

            placex = placex - (minX / temprat);
            placey = placey - (minY / temprat);



            bmp1.RotateFlip(RotateFlipType.Rotate180FlipX);
            float pensz = 2;
            // The travel lines and crosses use fixed 2-pixel pens that do not scale with zoom.
            Pen p3 = new Pen(Color.Red, pensz);
            Pen p4 = new Pen(Color.GreenYellow, pensz);

            Pen p = new Pen(linecol, linewidth);
            p.EndCap = System.Drawing.Drawing2D.LineCap.Round;
            p.StartCap = System.Drawing.Drawing2D.LineCap.Round;
            p.LineJoin = System.Drawing.Drawing2D.LineJoin.Round;
            p.DashCap = System.Drawing.Drawing2D.DashCap.Round;

            p4.EndCap = System.Drawing.Drawing2D.LineCap.Round;
            p4.StartCap = System.Drawing.Drawing2D.LineCap.Round;
            p4.LineJoin = System.Drawing.Drawing2D.LineJoin.Round;
            p4.DashCap = System.Drawing.Drawing2D.DashCap.Round;

            p3.EndCap = System.Drawing.Drawing2D.LineCap.Round;
            p3.StartCap = System.Drawing.Drawing2D.LineCap.Round;
            p3.LineJoin = System.Drawing.Drawing2D.LineJoin.Round;
            p3.DashCap = System.Drawing.Drawing2D.DashCap.Round;


            Graphics graphics = Graphics.FromImage(bmp1);

            
            // The sort reorders the caller's list in place, so the red travel lines run from left
            // to right.
            drillpoints.Sort((p1, p2) => p1.X.CompareTo(p2.X));
            for (int i=0;i<drillpoints.Count;i++)
            {


                // Shifting the bounding box by half its size centres the circle on the drill
                // point.
                graphics.DrawEllipse(p, placex + (drillpoints[i].X / temprat) - linewidth / 2, placey + drillpoints[i].Y / temprat - linewidth / 2, linewidth, linewidth);
                if (i > 0)
                {
                     graphics.DrawLine(p3, placex + (drillpoints[i-1].X / temprat), placey + (drillpoints[i-1].Y / temprat), placex + (drillpoints[i].X / temprat), placey + (drillpoints[i].Y / temprat));
                }
            }

           
            // The crosses are drawn in a second loop so that they lie on top of every circle and
            // travel line.
            for (int i = 0; i < drillpoints.Count; i++)
            {
                // Two diagonals, each spanning linewidth pixels on both axes, cross at the drill
                // point.
                graphics.DrawLine(p4, placex + (drillpoints[i].X / temprat) - linewidth / 2, placey + (drillpoints[i].Y / temprat) - linewidth / 2, placex + (drillpoints[i].X / temprat) + linewidth / 2, placey + (drillpoints[i].Y / temprat) + linewidth / 2);
                graphics.DrawLine(p4, placex + (drillpoints[i].X / temprat) - linewidth / 2, placey + (drillpoints[i].Y / temprat) + linewidth / 2, placex + (drillpoints[i].X / temprat) + linewidth / 2, placey + (drillpoints[i].Y / temprat) - linewidth / 2);
            }
            
            bmp1.RotateFlip(RotateFlipType.Rotate180FlipX);
        }
        /// <summary>
        /// Draws only holes whose radius is at least the unscaled linewidth. Each appears as a
        /// filled disk with an inner green-yellow ring, and red travel lines join the holes.
        /// </summary>
        public void drawspiraldrills(List<DXFImporter.DXFreader.Drilldatas> drillpoints, Color linecol, float linewidth, float Zoomin)
        {
            // The unscaled width is kept for comparison with each hole's radius, because linewidth
            // is rescaled below.
            float holdlinewidth = linewidth;
            int screenX = screensizeX - 2;
            int screenY = screensizeY - 2;
            int xlength = Math.Abs(maxX - minX);
            int ylength = Math.Abs(maxY - minY);
            float xrat = (float)xlength / screenX;
            float yrat = (float)ylength / screenY;
            float placex = 0;
            float placey = 0;
            float temprat = 1;
            //Zoom on drawing
            if (xrat >= yrat)
            {
                temprat = xrat * Zoomin;
                placey = screenY / 2 - (ylength / 2) / temprat;
                placex = screenX / 2 - (xlength / 2) / temprat;

            }

            if (xrat < yrat)
            {
                temprat = yrat * Zoomin;
                placex = screenX / 2 - (xlength / 2) / temprat;
                placey = screenY / 2 - (ylength / 2) / temprat;
            }


            linewidth = linewidth / temprat * 2;

            placex = placex - (minX / temprat);
            placey = placey - (minY / temprat);



            bmp1.RotateFlip(RotateFlipType.Rotate180FlipX);
            float pensz = 2;
            Pen p3 = new Pen(Color.Red, pensz);
            Pen p4 = new Pen(Color.GreenYellow, pensz);

            Pen p = new Pen(linecol, linewidth);
            SolidBrush brush = new SolidBrush(linecol);

            p.EndCap = System.Drawing.Drawing2D.LineCap.Round;
            p.StartCap = System.Drawing.Drawing2D.LineCap.Round;
            p.LineJoin = System.Drawing.Drawing2D.LineJoin.Round;
            p.DashCap = System.Drawing.Drawing2D.DashCap.Round;

            p4.EndCap = System.Drawing.Drawing2D.LineCap.Round;
            p4.StartCap = System.Drawing.Drawing2D.LineCap.Round;
            p4.LineJoin = System.Drawing.Drawing2D.LineJoin.Round;
            p4.DashCap = System.Drawing.Drawing2D.DashCap.Round;

            p3.EndCap = System.Drawing.Drawing2D.LineCap.Round;
            p3.StartCap = System.Drawing.Drawing2D.LineCap.Round;
            p3.LineJoin = System.Drawing.Drawing2D.LineJoin.Round;
            p3.DashCap = System.Drawing.Drawing2D.DashCap.Round;


            Graphics graphics = Graphics.FromImage(bmp1);


            // lastx and lasty hold the travel point of the last hole drawn; st stays false until
            // one is drawn, so holes skipped by the radius test do not break the chain of red
            // lines.
            float lastx = 0;
            float lasty = 0;
            bool st = false;
            
            drillpoints.Sort((p1, p2) => p1.X.CompareTo(p2.X));
            for (int i = 0; i < drillpoints.Count; i++)
            {

                if (holdlinewidth <= drillpoints[i].radius)
                {
                    // The disk's box is the centre minus the radius on each axis, with a side of
                    // twice the radius, all divided by temprat, so the disk matches the hole size
                    // at this scale.
                    graphics.FillEllipse(brush, placex + (drillpoints[i].X / temprat) - ((drillpoints[i].radius) / temprat), placey + drillpoints[i].Y / temprat - drillpoints[i].radius / temprat, drillpoints[i].radius * 2 / temprat, drillpoints[i].radius * 2 / temprat);
                    // The ring's box is shrunk by the scaled linewidth, so the ring's radius is
                    // the hole radius minus half that width.
                    graphics.DrawEllipse(p4, placex + (drillpoints[i].X / temprat) - ((drillpoints[i].radius) / temprat) + (linewidth / 2), placey + drillpoints[i].Y / temprat - drillpoints[i].radius / temprat + (linewidth / 2), drillpoints[i].radius * 2 / temprat - ((linewidth)), drillpoints[i].radius * 2 / temprat - ((linewidth)));
                    if (st)
                    {

                        // Each travel line ends at the hole's left edge moved inward by half the
                        // line width, at the centre's height, the same point stored as the next
                        // start.
                        graphics.DrawLine(p3, lastx, lasty, placex + (drillpoints[i].X / temprat) - ((drillpoints[i].radius) / temprat) + (linewidth / 2), placey + (drillpoints[i].Y / temprat));
                    }
                    lastx = placex + (drillpoints[i].X / temprat) - ((drillpoints[i].radius) / temprat) + (linewidth / 2);
                    lasty = placey + (drillpoints[i].Y / temprat);
                    st = true;
                }
            }

            bmp1.RotateFlip(RotateFlipType.Rotate180FlipX);
        } 

    }
}
