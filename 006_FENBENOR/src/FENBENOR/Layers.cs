/*
 * Plain data holders for drawing layers. layer keeps a name and integer line segments set by
 * setcoords; clayer keeps a name and paths held as integer X and Y arrays. Segments and paths both
 * carry jelzo, which starts at -1.
 */
namespace FENBENOR
{
    public class layer
    {
        public string layername;
        public class lines
        {
            public int X1;
            public int Y1;
            public int X2;
            public int Y2;
            public void setcoords(int X1, int Y1, int X2, int Y2)
            {
                this.X1 = X1;
                this.Y1 = Y1;
                this.X2 = X2;
                this.Y2 = Y2;
            }
            public int jelzo = -1;

        }
        public lines[] line;

    }
    public class clayer
    {
        public string layername;
        public class paths
        {
            public int[] X;
            public int[] Y;
            public int jelzo = -1;
        }
        public paths[] path;

    }
}
