using System.Drawing;

namespace FENBENOR
{
    /// <summary>
    /// Font measures scaled from design units to the font size unit.
    /// </summary>
    public class FontInfo
    {

        public float EmHeightPixels;//The size of the characters from bottom to top of lowercase 'h'
        public float AscentPixels;//The distance from the baseline to the top of the cell.
        public float DescentPixels;//The distance from the baseline to the bottom of the cell. 
        public float CellHeightPixels;//Ascent + Descent
        public float InternalLeadingPixels; //CellHeight-EmHeightPixels
        public float LineSpacingPixels;//The size of a line with maxinum distance to the next line
        public float ExternalLeadingPixels;//LineSpacingPixels-CellHeight
        public float Baselinefromtop;
        public float Baselinefrombottom;
        public float Totalheight;



        public FontInfo(Font the_font)
        {
            // Design units per em; each cell metric is size * metric / em_height.
            float em_height = the_font.FontFamily.GetEmHeight(the_font.Style);
            EmHeightPixels = the_font.Size;
            float design_to_pixel = the_font.Size;
            // Example: size 12, cell ascent 1854, em height 2048 gives about 10.86.
            AscentPixels = the_font.Size * the_font.FontFamily.GetCellAscent(the_font.Style) / em_height;
            DescentPixels = the_font.Size * the_font.FontFamily.GetCellDescent(the_font.Style) / em_height;
            CellHeightPixels = AscentPixels + DescentPixels;

            // Space above the characters inside the cell, since EmHeightPixels equals the font
            // size.
            InternalLeadingPixels = CellHeightPixels - EmHeightPixels;
            LineSpacingPixels =
                design_to_pixel *
                the_font.FontFamily.GetLineSpacing(the_font.Style) / em_height;
            ExternalLeadingPixels = LineSpacingPixels - CellHeightPixels;
            // Ascent minus internal leading, so measured from the top of the em box rather than
            // the cell.
            Baselinefromtop = (AscentPixels - InternalLeadingPixels);
            Baselinefrombottom = DescentPixels;
            Totalheight = the_font.Size;
        }
    }

}
