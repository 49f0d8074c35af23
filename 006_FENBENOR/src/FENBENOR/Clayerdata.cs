using System.Collections.Generic;
using ClipperLib;

namespace FENBENOR
{
    /// <summary>
    /// One DXF layer split by sortpath: its traced outlines, the lines that belong to no outline,
    /// and the outlines as Clipper polygons.
    /// </summary>
    public class Clayerdata
    {
        public string Layername;
        public clayer Closedlayer;
        public layer Openlayer;
        public List<List<IntPoint>> Closedpoly;
    }
}
