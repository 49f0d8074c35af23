using System.Windows.Forms;
using Plugininterface;
using Xunit;

public class Printer3DTests
{
    static Form Printerform(Entry entry) { return (Form)Hosted.Member(Hosted.Plugin(entry), "myform"); }

    /// <summary>Z homed, a button jog stopped at X1 Y2 Z3 A4, as a user would do it.</summary>
    static void Stopjog(Hosted h)
    {
        // Order matters here: led 58 comes first because without it buttons are ignored, as the
        // last test shows. The position is set before button 130, so that position is the one
        // stored.
        foreach (string command in new[] { "led 58 1", "led 54 1", "pos 1 2 3 4 0 0", "button 130", "led 54 0" })
            h.host.Command(command);
    }

    [Fact]
    public void Stop_while_jogging_stores_the_position_and_lifts_Z()
    {
        using (Hosted h = new Hosted())
        {
            Form form = Printerform(h.Load("Printer3D.dll"));
            bool offthread = false;
            // Records whether any change to label1's text happened on a thread other than the
            // form's own.
            Hosted.Control<Label>(form, "label1").TextChanged += (s, e) => offthread |= form.InvokeRequired;
            Stopjog(h);
            // Waitfor pumps GUI messages, so label updates marshalled to the GUI thread can run.
            // The -2 is the plunge used with a fresh profile, where none was typed.
            Assert.True(h.Waitfor("Codesync G53 G0 Z-2"));
            Assert.False(offthread, "The stop thread set the form's labels off the GUI thread");
            Assert.Equal("X:1", Hosted.Control<Label>(form, "label1").Text);
            Assert.Equal("A:4", Hosted.Control<Label>(form, "label4").Text);
        }
    }

    [Fact]
    public void Cycle_start_returns_to_the_stored_position()
    {
        using (Hosted h = new Hosted())
        {
            h.Load("Printer3D.dll");
            Stopjog(h);
            Assert.True(h.Waitfor("Codesync G53 G0 Z-2"));
            // The machine is moved away first, so the return moves can only come from the stored
            // position.
            h.host.Command("pos 9 9 9 9 0 0");
            h.host.Command("cyclestart");
            // A is set through its DRO first, then X and Y move together, and Z moves last.
            // Carriage returns are removed, so the check works with either line ending.
            Assert.Contains("ChangeaxisDROvalue 3 4\nCodesync G0 X1 Y2\nCodesync G0 Z3\n", h.Printed.Replace("\r", ""));
            Assert.DoesNotContain("Callbutton 103", h.Printed);
        }
    }

    [Fact]
    public void Reset_clears_the_position_so_cycle_start_presses_103()
    {
        using (Hosted h = new Hosted())
        {
            Form form = Printerform(h.Load("Printer3D.dll"));
            Stopjog(h);
            Assert.True(h.Waitfor("Codesync G53 G0 Z-2"));
            // Button 127 resets: the labels go back to "-", and the host prints both button 127
            // and button 103.
            h.host.Command("button 127");
            Assert.Equal("X:-", Hosted.Control<Label>(form, "label1").Text);
            Assert.Contains("Callbutton 127\nCallbutton 103\n", h.Printed.Replace("\r", ""));
            h.host.Command("cyclestart");
            Assert.DoesNotContain("Codesync G0 X", h.Printed);
            // Button 103 is pressed twice, once by the reset and once by the cycle start, which
            // finds no stored position.
            Assert.Equal(2, h.Printed.Split(new[] { "Callbutton 103" }, System.StringSplitOptions.None).Length - 1);
        }
    }

    [Fact]
    public void The_typed_Zplunge_is_read_back_at_the_next_start()
    {
        string profile;
        using (Hosted h = new Hosted())
        {
            // The profile name is kept so that the second host reads the same profile file.
            profile = h.host.mainform.LS.Getprofilename();
            Hosted.Control<TextBox>(Printerform(h.Load("Printer3D.dll")), "ZplungeTextbox").Text = "-7.5";
            // Shutting down here saves the typed value, and the second host loads it from the
            // shared profile.
            h.host.Shutdown();
            using (Hosted next = new Hosted(profile))
            {
                Form form = Printerform(next.Load("Printer3D.dll"));
                Assert.Equal("-7.5", Hosted.Control<TextBox>(form, "ZplungeTextbox").Text);
                Stopjog(next);
                Assert.True(next.Waitfor("Codesync G53 G0 Z-7.5"));
            }
        }
    }

    [Fact]
    public void Without_Z_homed_every_button_is_ignored()
    {
        using (Hosted h = new Hosted())
        {
            Entry entry = h.Load("Printer3D.dll");
            // The same commands as Stopjog, but without led 58, followed by a reset and a cycle
            // start.
            foreach (string command in new[] { "led 54 1", "pos 1 2 3 4 0 0", "button 130", "led 54 0", "button 127", "cyclestart" })
                h.host.Command(command);
            entry.Loop_event();
            // Waitfor returns false once its five seconds pass without a Codesync line.
            Assert.False(h.Waitfor("Codesync"));
            Assert.DoesNotContain("Callbutton 103", h.Printed);
            Assert.Equal("Home the Z-axis for this plugin to work!", Hosted.Control<Label>(Printerform(entry), "label9").Text);
        }
    }
}
