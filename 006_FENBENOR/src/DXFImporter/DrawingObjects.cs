using System.Drawing;

namespace DXFImporter
{
    /// <summary>
    /// The drawing entities that DXFreader keeps in its drawing list, with the unscaled
    /// coordinates it reads.
    /// </summary>
    public class Line
    {
        public Point startpoint;
        public Point endpoint;
        public Color color;
        public int linewidth;

        public Line(Point startpoint, Point endpoint, Color color, int linewidth)
        {
            this.startpoint = startpoint;
            this.endpoint = endpoint;
            this.color = color;
            this.linewidth = linewidth;
        }
    }

    public class polyline
    {
        public Color color;
        public int linewidth;

        public polyline(Color color, int linewidth)
        {
            this.color = color;
            this.linewidth = linewidth;
        }
    }

    public class arc
    {
        public Point center;
        public double radius;
        public double startangle;
        public double stopangle;
        public Color color;
        public Color highlightcolor;
        public int linewidth;

        public arc(Point center, double radius, double startangle, double stopangle, Color color, Color highlightcolor, int linewidth)
        {
            this.center = center;
            this.radius = radius;
            this.startangle = startangle;
            this.stopangle = stopangle;
            this.color = color;
            this.highlightcolor = highlightcolor;
            this.linewidth = linewidth;
        }
    }

    /// <summary>
    /// Names the kind of an entity and its index in the drawing list.
    /// </summary>
    public class DrawingObject
    {
        public enum objectType { line, polyline, arc }

        public int type;
        public int indexNo;

        public DrawingObject(int type, int indexNo)
        {
            this.type = type;
            this.indexNo = indexNo;
        }
    }
}
