/*
 * Drives FENBENOR's Form1 directly, with no user and no host. The Fenbenor helper shows the window
 * and writes throwaway DXF files built from pipe-separated group code and value pairs. It also
 * sets NumericUpDown inputs by name, picks layer, operation and direction, clicks Generate and
 * reads back the code view text. The tests compare that G-code, or the X/Y points parsed from it,
 * with the geometry of the sample drawing or a small drawing of their own. Coordinates read back
 * from the reader are in units of 1/10000, so 10 in the drawing is 100000. Finished runs a
 * generation on a separate thread so that a generation that never returns times out.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using FENBENOR;
using Xunit;

/// <summary>FENBENOR's main window as the program builds it, and drawings to open in it.</summary>
public sealed class Fenbenor : IDisposable
{
    public readonly Form1 form = new Form1();
    /// <summary>
    /// Each temporary drawing written by Drawing, deleted again in Dispose.
    /// </summary>
    readonly List<string> files = new List<string>();

    public Fenbenor() { form.Show(); }

    /// <summary>
    /// Resolved from the test assembly's folder six levels up, so it only finds the sample while
    /// the build output keeps that depth.
    /// </summary>
    public static readonly string Sample = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../../shared/samples/sample.dxf"));

    /// <summary>A DXF file with one layer, L, holding the given entities.</summary>
    public string Drawing(params string[] entities)
    {
        // A GUID name keeps drawings of concurrent tests from overwriting each other.
        string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".dxf");
        files.Add(file);
        string text = "0|SECTION|2|TABLES|0|TABLE|2|LAYER|0|LAYER|100|AcDbLayerTableRecord|2|L|70|0|0|ENDTAB|0|ENDSEC|0|SECTION|2|ENTITIES|"
            + string.Concat(entities) + "0|ENDSEC|0|EOF";
        File.WriteAllText(file, text.Replace("|", "\n") + "\n");
        return file;
    }

    public static string Rectangle(double x1, double y1, double x2, double y2)
    {
        // Closed (70 = 1) four-vertex LWPOLYLINE visiting (x1,y1), (x2,y1), (x2,y2), (x1,y2). With
        // x1 < x2 and y1 < y2 that is anticlockwise. InvariantCulture keeps decimal points
        // whatever the thread culture.
        return string.Format(CultureInfo.InvariantCulture, "0|LWPOLYLINE|8|L|90|4|70|1|43|0.0|10|{0}|20|{1}|10|{2}|20|{1}|10|{2}|20|{3}|10|{0}|20|{3}|", x1, y1, x2, y2);
    }

    public static string Line(double x1, double y1, double x2, double y2)
    {
        // LINE from (x1,y1) to (x2,y2) at Z 0, with groups 10/20/30 for the start and 11/21/31 for
        // the end.
        return string.Format(CultureInfo.InvariantCulture, "0|LINE|8|L|10|{0}|20|{1}|30|0.0|11|{2}|21|{3}|31|0.0|", x1, y1, x2, y2);
    }

    /// <summary>
    /// The control is found as input + "input", so Set("Tooldia", 2) sets "Tooldiainput".
    /// NumericUpDown throws ArgumentOutOfRangeException for a value outside its Minimum and
    /// Maximum.
    /// </summary>
    public void Set(string input, decimal value) { Hosted.Control<NumericUpDown>(form, input + "input").Value = value; }

    /// <summary>Operations: 0 profile cut, 1 cut on the line, 2 spiral drill, 3 pocket, 4 drill.</summary>
    public string Generate(string layer, int operation, int direction = 0)
    {
        form.Layerscombobox.SelectedItem = layer;
        Hosted.Control<ComboBox>(form, "Operationcombobox").SelectedIndex = operation;
        Hosted.Control<ComboBox>(form, "Directioncombobox").SelectedIndex = direction;
        Hosted.Control<Button>(form, "Generatebutton").PerformClick();
        // The code view's lines end in CR LF; removing CR lets expected strings use \n alone.
        return form.Codeview.Text.Replace("\r", "");
    }

    /// <summary>Every X and Y that the code moves to.</summary>
    public static List<double[]> Points(string code)
    {
        // Only lines starting "G1 X" or "G0 X" count, and words are split on single spaces, so "G1
        // X59 Y39" gives {59, 39}. Drill lines written "Y 25" would leave an empty number and fail
        // to parse, so this is used on cut and pocket code only.
        return code.Split('\n').Where(l => l.StartsWith("G1 X") || l.StartsWith("G0 X"))
            .Select(l => l.Split(' ')).Select(w => new[] { double.Parse(w[1].Substring(1), CultureInfo.InvariantCulture), double.Parse(w[2].Substring(1), CultureInfo.InvariantCulture) })
            .ToList();
    }

    public void Dispose()
    {
        form.Close();
        // Closed first, then the drawings are deleted.
        foreach (string file in files) File.Delete(file);
    }
}

public class FenbenorTests
{
    /// <summary>The window with the sample open, or with a drawing of the given entities.</summary>
    static Fenbenor Opened(params string[] entities)
    {
        Fenbenor f = new Fenbenor();
        // With no entities the shared sample is opened, otherwise a new drawing of them.
        f.form.Loaddxf(entities.Length == 0 ? Fenbenor.Sample : f.Drawing(entities));
        return f;
    }

    /// <summary>
    /// The code generated in a window of the sample on a thread of its own, so that a generation
    /// that never ends fails the test with the given message instead of hanging it.
    /// </summary>
    static string Finished(Func<Fenbenor, string> generate, string failure)
    {
        string code = null;
        // A background thread does not keep the test process alive if the generation hangs. The
        // window is built on that thread, so nothing is shared with the caller's window.
        Thread run = new Thread(() => { using (Fenbenor g = Opened()) code = generate(g); }) { IsBackground = true };
        run.Start();
        // Waits at most 60 seconds. On timeout the assertion fails and the thread is left running.
        Assert.True(run.Join(60000), failure);
        return code;
    }

    [Fact]
    public void Opening_a_drawing_lists_its_layers()
    {
        using (Fenbenor f = Opened())
            Assert.Equal(new object[] { "0", "CUT", "DRILL" }, f.form.Layerscombobox.Items.Cast<object>());
    }

    [Fact]
    public void A_profile_cut_follows_the_outline_one_tool_radius_in_at_every_depth()
    {
        using (Fenbenor f = Opened())
        {
            // Tool radius 1, so the sample's CUT rectangle, 10 to 60 by 10 to 40, is followed at
            // 11 to 59 by 11 to 39.
            f.Set("Tooldia", 2);
            string code = f.Generate("CUT", 0);
            // First pass at Z0: a rapid to the start corner, then the closed loop at feed 600.
            Assert.Contains("G0 X59 Y39\nF200\nG1 Z0\nF600\nG1 X59 Y39\nG1 X11 Y39\nG1 X11 Y11\nG1 X59 Y11\nG1 X59 Y39\n", code);
            Assert.Contains("G1 Z-1\n", code);
            // The last pass at Z-2 repeats the same loop, then Z5 retract and M5 M30 end the
            // program.
            Assert.EndsWith("G1 Z-2\nF600\nG1 X59 Y39\nG1 X11 Y39\nG1 X11 Y11\nG1 X59 Y11\nG1 X59 Y39\nG0 Z5\nM5 M30\n", code);
            Assert.NotNull(f.form.pb4.Image);
        }
    }

    [Fact]
    public void Conventional_cuts_outside_and_on_the_line_follows_the_outline()
    {
        using (Fenbenor f = Opened())
        {
            f.Set("Tooldia", 2);
            // Direction 1 moves the path outward by the radius: X 9 to 61, Y up to 41.
            List<double[]> outside = Fenbenor.Points(f.Generate("CUT", 0, 1));
            Assert.Equal(9, outside.Min(p => p[0]), 3);
            Assert.Equal(61, outside.Max(p => p[0]), 3);
            Assert.Equal(41, outside.Max(p => p[1]), 3);
            // Operation 1 keeps the tool centre on the drawn corner (60, 40).
            Assert.Contains("G1 X60 Y40\n", f.Generate("CUT", 1));
        }
    }

    [Fact]
    public void A_frame_keeps_its_hole_whatever_direction_its_outlines_were_traced()
    {
        // Both outlines come from Rectangle and so share one winding. The hole must still be
        // recognised from its position inside the outer outline.
        using (Fenbenor f = Opened(Fenbenor.Rectangle(0, 0, 40, 40), Fenbenor.Rectangle(10, 10, 30, 30)))
        {
            f.Set("Tooldia", 2);
            f.Set("Cutdepth", -1);
            List<double[]> points = Fenbenor.Points(f.Generate("L", 0));
            // The outer edge moves in to 1 and 39, the hole's edge out to 9 and 31.
            Assert.Equal(1, points.Min(p => p[0]), 3);
            Assert.Equal(39, points.Max(p => p[0]), 3);
            Assert.Contains(points, p => Math.Abs(p[0] - 31) < 1e-6);
            Assert.Contains(points, p => Math.Abs(p[0] - 9) < 1e-6);
            // No move may cross the inside of the hole, taken as 9.5 to 30.5 to allow for
            // rounding.
            Assert.DoesNotContain(points, p => p[0] > 9.5 && p[0] < 30.5 && p[1] > 9.5 && p[1] < 30.5);
        }
    }

    [Fact]
    public void A_pocket_clears_the_area_inside_the_outline()
    {
        using (Fenbenor f = Opened())
        {
            f.Set("Tooldia", 2);
            f.Set("Overlap", 50);
            string climb = f.Generate("CUT", 3);
            List<double[]> points = Fenbenor.Points(climb);
            // Every point stays one radius inside 10 to 60 by 10 to 40.
            Assert.All(points, p => Assert.InRange(p[0], 11, 59));
            Assert.All(points, p => Assert.InRange(p[1], 11, 39));
            // Passes one tool radius apart reach the middle, Y 25, within a radius.
            Assert.Contains(points, p => Math.Abs(p[1] - 25) <= 1);
            // Number of pocket passes at 50% overlap, compared below with 0%.
            int passes = f.form.cif.polylist.Sum(g => g.Count);
            // Conventional clears the same area: every pass shrinks the outline.
            string conventional = Finished(g => { g.Set("Tooldia", 2); g.Set("Overlap", 50); return g.Generate("CUT", 3, 1); }, "The Conventional pocket did not finish");
            // The conventional run uses a fresh window on its own thread, yet must give exactly
            // the same text as climb.
            Assert.Equal(climb, conventional);
            f.Set("Overlap", 0);
            f.Generate("CUT", 3);
            // Less overlap means wider steps, so fewer passes are needed to clear the same area.
            Assert.True(f.form.cif.polylist.Sum(g => g.Count) < passes);
        }
    }

    [Fact]
    public void Drilling_pecks_at_the_hole()
    {
        using (Fenbenor f = Opened())
            Assert.Contains("G0 X35 Y 25\nG0 Z0\nG73 X35 Y 25 R0 Z-2 Q1\nG0 Z5\n", f.Generate("DRILL", 4));
    }

    [Fact]
    public void A_spiral_drill_arcs_around_the_hole_centre()
    {
        using (Fenbenor f = Opened())
        {
            // Hole radius 4, tool radius 1.5: the helix runs 2.5 from the centre at X35.
            Assert.Contains("G0 X32.5 Y 25\nG0 Z0\nG03 X32.5 Y 25 I2.5 J0 Z-1\nG03 X32.5 Y 25 I2.5 J0 Z-2\nG03 X32.5 Y 25 I2.5 J0 Z-2\n", f.Generate("DRILL", 2));
        }
        // A depth shorter than one step is cut in one turn.
        string shallow = Finished(g => { g.Set("Startdepth", -1); g.Set("Cutdepth", -1.5m); return g.Generate("DRILL", 2); }, "The spiral drill did not finish");
        // From a start of -1 the helix reaches -1.5 in one turn, then repeats it once before the
        // retract.
        Assert.Contains("G0 Z-1\nG03 X32.5 Y 25 I2.5 J0 Z-1.5\nG03 X32.5 Y 25 I2.5 J0 Z-1.5\nG0 Z5\n", shallow);
    }

    [Fact]
    public void A_hole_as_wide_as_the_tool_is_pecked_at_its_centre_and_a_smaller_one_skipped()
    {
        using (Fenbenor f = Opened())
        {
            f.Set("Tooldia", 8);
            // Tool diameter 8 equals the hole's diameter (radius 4), so no helix is left and the
            // hole is pecked straight at its centre.
            Assert.Contains("G00 X35 Y 25\nG73 X35 Y 25 R0 Z-2 Q1\n", f.Generate("DRILL", 2));
            f.Set("Tooldia", 10);
            // A 10 mm tool is wider than the hole, so neither a helix nor a peck is written.
            string code = f.Generate("DRILL", 2);
            Assert.DoesNotContain("G03", code);
            Assert.DoesNotContain("G73", code);
        }
    }

    [Fact]
    public void Saving_writes_the_code_cut_at_the_line_limit()
    {
        using (Fenbenor f = Opened())
        {
            string file = Path.GetTempFileName();
            // Savecodetofile belongs to the form's private codegen field, which Hosted.Member
            // retrieves by name.
            Codegen codegen = (Codegen)Hosted.Member(f.form, "codegen");
            string shortcode = f.Generate("DRILL", 4);
            codegen.Savecodetofile(file);
            Assert.Equal(shortcode, File.ReadAllText(file).Replace("\r", ""));

            // Half-mm passes make the pocket program long enough to hit the save limit.
            f.Set("Depthperpass", 0.5m);
            f.Generate("CUT", 3);
            codegen.Savecodetofile(file);
            string[] saved = File.ReadAllLines(file);
            // Deleted before the asserts so that a failing check leaves no temp file behind.
            File.Delete(file);
            Assert.Equal(253, saved.Length);
            Assert.Equal("M5 M30", saved[250]);
            Assert.Equal("(Unlicensed software limit reached at line250.)", saved[251]);
        }
    }

    [Fact]
    public void Under_a_comma_culture_a_dotted_layer_is_read_and_the_code_keeps_dots()
    {
        CultureInfo culture = Thread.CurrentThread.CurrentCulture;
        // de-DE writes decimals with a comma, so any culture-dependent parse or format of "0.5" or
        // "19.5" would show here. The finally block restores the thread's culture for later tests.
        Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
        try
        {
            using (Fenbenor f = new Fenbenor())
            {
                string file = f.Drawing(Fenbenor.Rectangle(0.5, 0.5, 20.5, 10.5));
                // Replacing the whole line "L" renames the layer both in the table and in the
                // entity's group 8.
                File.WriteAllText(file, File.ReadAllText(file).Replace("\nL\n", "\nL.1\n"));
                f.form.Loaddxf(file);
                f.Set("Tooldia", 2);
                // Rectangle 0.5 to 20.5 by 0.5 to 10.5 with tool radius 1 gives corners at 19.5
                // and 9.5; the output must keep dots.
                Assert.Contains("G1 X19.5 Y9.5\nG1 X1.5 Y9.5\n", f.Generate("L.1", 0));
            }
        }
        finally
        {
            Thread.CurrentThread.CurrentCulture = culture;
        }
    }

    [Fact]
    public void Each_entity_is_read_whole_and_on_its_own()
    {
        using (Fenbenor f = Opened(
            // Group 70 = 129: closed, with linetype generation.
            Fenbenor.Rectangle(0, 0, 20, 10).Replace("|70|1|", "|70|129|"),
            "0|CIRCLE|8|L|10|30.0|20|5.0|30|0.0|40|3.0|", Fenbenor.Line(40, 0, 50, 0),
            // A circular arc of 30 degrees is no hole.
            "0|ELLIPSE|8|L|10|60.0|20|5.0|30|0.0|11|4.0|21|0.0|31|0.0|40|1.0|41|0.0|42|0.5236|",
            // A TEXT at 30 degrees, without the optional group 51, then a line and an arc.
            "0|TEXT|8|L|10|0.0|20|20.0|30|0.0|40|5.0|1|AB|50|30.0|", Fenbenor.Line(0, 40, 10, 40),
            "0|ARC|8|L|10|80.0|20|5.0|30|0.0|40|2.0|50|0.0|51|90.0|",
            // A long MTEXT comes in a group 3 chunk and the group 1 rest.
            "0|MTEXT|8|L|10|0.0|20|60.0|30|0.0|40|5.0|3|WWWWWWWW|1|W|44|1.0|"))
        {
            // The drawing has only layer L, so it is the first entry.
            Clayerdata layer = f.form.cif.Layersdata[0];
            // The rectangle and the circle are outlines; the lines stay open.
            Assert.Equal(2, layer.Closedpoly.Count(p => p.All(pt => pt.Y <= 100000)));
            Assert.Contains(layer.Openlayer.line, l => l.X1 == 400000 && l.X2 == 500000);
            Assert.Contains(layer.Openlayer.line, l => l.Y1 == 400000 && l.Y2 == 400000);
            // Exactly one drill point on the layer.
            Assert.Single(f.form.cif.reader.drillpoints[0]);
            // The text runs up and right from its insertion point at Y 20.
            var text = f.form.cif.reader.Layersum[0].line.Where(l => l.Y1 > 105000 && l.Y1 < 390000 && l.X1 < 150000).ToList();
            Assert.NotEmpty(text);
            // A tolerance of 1000 units (0.1) allows for glyph strokes starting slightly off the
            // insertion point.
            Assert.All(text, l => Assert.True(l.Y1 >= 199000 && l.X1 >= -1000, l.X1 + " " + l.Y1));
            // The MTEXT keeps its chunk, so it reaches past X 20.
            Assert.True(f.form.cif.reader.Layersum[0].line.Where(l => l.Y1 > 500000).Max(l => l.X1) > 200000);
        }
    }

    [Fact]
    public void A_drawing_smaller_than_the_preview_is_scaled_up_to_fill_it()
    {
        // A rectangle of 0.02 by 0.01 units would be under a pixel unless scaled to the preview.
        using (Fenbenor f = Opened(Fenbenor.Rectangle(0, 0, 0.02, 0.01)))
        {
            f.Generate("L", 1);
            System.Drawing.Bitmap preview = (System.Drawing.Bitmap)f.form.pb4.Image;
            // The centre pixel is white unless the outline was scaled up to fill the preview.
            Assert.NotEqual(System.Drawing.Color.White.ToArgb(), preview.GetPixel(preview.Width / 2, preview.Height / 2).ToArgb());
        }
    }

    [Fact]
    public void A_single_line_sets_both_bounds_of_the_extents()
    {
        using (Fenbenor f = Opened(Fenbenor.Line(0, 5, 10, 5)))
        {
            // A horizontal line at Y 5: X runs 0 to 100000, and Y's minimum and maximum are both
            // 50000.
            Assert.Equal(0, f.form.cif.reader.XMin);
            Assert.Equal(100000, f.form.cif.reader.XMax);
            Assert.Equal(50000, f.form.cif.reader.YMin);
            Assert.Equal(50000, f.form.cif.reader.YMax);
        }
    }
}
