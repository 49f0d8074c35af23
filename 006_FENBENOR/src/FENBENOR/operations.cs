using System.Collections.Generic;
using ClipperLib;

namespace FENBENOR
{
    public class operations
    {
        /// <summary>
        /// Arc tolerance in path units: the reader's 0.01 drawing units at its mscale of 10000.
        /// </summary>
        public double arctolerance = 100;

        /// <summary>
        /// Offsets closed outlines by delta path units with round joins; a negative delta shrinks
        /// them. The outlines are first taken with the even-odd rule, since sortpath traces them
        /// in either direction: a frame with a hole, or two shapes of opposite direction, still
        /// come out as outer shapes and holes. Once every shape has shrunk away the result is
        /// empty.
        /// </summary>
        public List<List<IntPoint>> offsetpath(List<List<IntPoint>> polys, double delta)
        {
            Clipper clipper = new Clipper();
            clipper.AddPaths(polys, PolyType.ptSubject, true);
            List<List<IntPoint>> outlines = new List<List<IntPoint>>();
            clipper.Execute(ClipType.ctUnion, outlines, PolyFillType.pftEvenOdd, PolyFillType.pftEvenOdd);

            ClipperOffset offset = new ClipperOffset();
            offset.ArcTolerance = arctolerance;
            offset.AddPaths(outlines, JoinType.jtRound, EndType.etClosedPolygon);
            List<List<IntPoint>> result = new List<List<IntPoint>>();
            offset.Execute(ref result, delta);
            return result;
        }
    }
}
