/*
 * Tests Entry directly: it loads plug-ins from their built files with Get_event, checks the codes
 * its event methods return, and checks calls from a plug-in back into the host's settings, LEDs
 * and code execution. Each test runs inside its own Hosted with a fresh profile.
 */
using Plugininterface;
using Xunit;

public class PlugininterfaceTests
{
    [Fact]
    public void Get_event_loads_a_built_plugin_and_reports_a_missing_one()
    {
        using (Hosted h = new Hosted())
        {
            Entry entry = new Entry();
            // Pluginfile gives the path relative to the host's Plugins folder, and a successful
            // load fills Plugproperties from the plug-in.
            Assert.True(entry.Get_event(Hosted.Pluginfile("Debugger.dll"), h.host));
            Assert.Equal("Debugger", entry.Plugproperties.pluginname);
            Assert.Equal("1.0001", entry.Plugproperties.pluginversion);
            Assert.Equal("ValbeFen Kft.", entry.Plugproperties.author);
            Assert.Equal(Hosted.Pluginfile("Debugger.dll"), entry.Plugproperties.pluginfilename);

            // A file that does not exist makes Get_event return false instead of throwing.
            Assert.False(new Entry().Get_event(Hosted.Pluginfile("Missing.dll"), h.host));
        }
    }

    [Fact]
    public void Events_return_0_when_run_minus_1_on_error_and_minus_2_when_disabled()
    {
        using (Hosted h = new Hosted())
        {
            Entry entry = new Entry();
            entry.Get_event(Hosted.Pluginfile("Laserengrave.dll"), h.host);
            // Before Init_event the plug-in has no form, so showing it throws inside the plug-in.
            Assert.Equal(-1, entry.Showup_event());
            entry.Init_event();
            Assert.Equal(0, entry.Showup_event());
            Assert.Equal(0, entry.Loop_event());
            // The plug-in has no such method.
            Assert.Equal(-1, entry.Textfieldclick_event(1, true));
            // With enabled cleared, both events return -2. It is set back before Shutdown_event.
            entry.enabled = false;
            Assert.Equal(-2, entry.Showup_event());
            Assert.Equal(-2, entry.Loop_event());
            entry.enabled = true;
            entry.Shutdown_event();
        }
    }

    [Fact]
    public void Host_calls_reach_the_executer()
    {
        using (Hosted h = new Hosted())
        {
            Entry entry = h.Load("Debugger.dll");
            // A read of a missing key returns the default given as the third argument, and a
            // second write replaces the first value.
            entry.Writekey("Section", "Key", "value 1");
            Assert.Equal("value 1", entry.Readkey("Section", "Key", "none"));
            Assert.Equal("none", entry.Readkey("Section", "Other", "none"));
            entry.Writekey("Section", "Key", "value 2");
            Assert.Equal("value 2", entry.Readkey("Section", "Key", "none"));

            entry.SetLED(true, 58);
            // SetLED changes the host's LED state, and GetLED reads that state back.
            Assert.True(h.host.GetLED(58));
            entry.Code("G0 X1");
            Assert.Contains("Code G0 X1", h.Printed);
        }
    }
}
