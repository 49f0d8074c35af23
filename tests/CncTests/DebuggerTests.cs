/*
 * Loads the built Debugger plug-in through Hosted: one test sets ten debug values with the host's
 * "debug" command, runs one loop and reads them back from the plug-in's labels, and the other
 * checks that Configure_event opens a form named ConfigForm.
 */
using System.Windows.Forms;
using Plugininterface;
using Xunit;

public class DebuggerTests
{
    [Fact]
    public void One_loop_shows_the_debug_values()
    {
        using (Hosted h = new Hosted())
        {
            Entry entry = h.Load("Debugger.dll");
            h.host.Command("debug 1 2 3 4 5 6 7 8 9 10.5");
            Assert.Equal(0, entry.Loop_event());
            Form form = (Form)Hosted.Member(Hosted.Plugin(entry), "myform");
            for (int i = 1; i <= 9; i++)
                Assert.Equal("D" + i + ":" + i, Hosted.Control<Label>(form, "label" + i).Text);
            Assert.Equal("D10:10.5", Hosted.Control<Label>(form, "label10").Text);
        }
    }

    [Fact]
    public void Configure_shows_the_ConfigForm()
    {
        using (Hosted h = new Hosted())
        {
            Entry entry = h.Load("Debugger.dll");
            // The timer is started before Configure_event so that it can close the modal form
            // while that call waits on it; shown() reports whether it did.
            var shown = Hosted.Closewhenshown("ConfigForm");
            Assert.Equal(0, entry.Configure_event());
            Assert.True(shown());
        }
    }
}
