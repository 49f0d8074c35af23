using System;
using System.IO;
using System.Linq;
using Plugininterface;
using Xunit;

/// <summary>Runs the pendant plug-in against the pendant driver's stand-in in a folder of its own.</summary>
public sealed class Pendant : IDisposable
{
    /// <summary>
    /// The Pendant owns this Hosted and disposes it in Dispose.
    /// </summary>
    public readonly Hosted h = new Hosted();
    public readonly string folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
    public Entry entry;

    public Pendant(params string[] commands)
    {
        Directory.CreateDirectory(folder);
        // Environment variables are process-wide. The assembly attribute that turns off test
        // parallelization keeps each pendant's folder from being seen by another test.
        Environment.SetEnvironmentVariable("UCR200_DIR", folder);
        // The commands run before the plug-in loads, so the machine state is already in place when
        // the plug-in first reads it.
        foreach (string command in commands) h.host.Command(command);
    }

    /// <summary>
    /// Values written to the UCR200 section before Load are the ones the plug-in reads when it
    /// loads.
    /// </summary>
    public Pendant Setting(string key, string value) { h.host.Writekey("UCR200", key, value); return this; }

    public Pendant Load() { entry = h.Load("UCR200Plugin.dll"); return this; }

    public void Ticks(int n) { for (int i = 0; i < n; i++) entry.Loop_event(); }

    /// <summary>The four display lines as the pendant shows them, without the codes.</summary>
    public string[] Display()
    {
        string file = Path.Combine(folder, "UCR200.display");
        // Substring(1, 22) drops the first character of each line and keeps the 22 after it. Until
        // the plug-in has written the file, the result is empty.
        return File.Exists(file) ? File.ReadAllLines(file).Take(4).Select(l => l.Substring(1, 22)).ToArray() : new string[0];
    }

    /// <summary>Wheel and key lines for the next polls, once the plug-in has connected.</summary>
    public void Polls(params string[] lines) { File.WriteAllLines(Path.Combine(folder, "UCR200.keys"), lines); }

    /// <summary>
    /// LCD is itself a member of the plug-in reached by reflection, and the named member is read
    /// from it in the same way.
    /// </summary>
    public object LCD(string member) { return Hosted.Member(Hosted.Member(Hosted.Plugin(entry), "LCD"), member); }

    public void Dispose()
    {
        h.Dispose();
        // Both variables are cleared so that a later test does not inherit them.
        Environment.SetEnvironmentVariable("UCR200_DIR", null);
        Environment.SetEnvironmentVariable("UCR200_OPEN", null);
        Directory.Delete(folder, true);
    }
}

public class UCR200Tests
{
    /// <summary>
    /// With Fiveaxes below, these checks give the X, Y and Z rows. Each further check, 28 and then
    /// 37, adds A and then B.
    /// </summary>
    const string Threeaxes = "check 1 1;check 10 1;check 19 1;led 18 1";

    static Pendant Connected(Pendant p)
    {
        p.Load().Ticks(16);
        return p;
    }

    static Pendant Connected(string commands) { return Connected(new Pendant(commands.Split(';'))); }

    [Fact]
    public void The_display_shows_the_positions_and_the_run_state()
    {
        // With three decimals, 1.5 shows as 1.500, and field 867 appears as the feed, F: 1500.
        using (Pendant p = Connected(new Pendant((Threeaxes + ";pos 1.5 -2.25 30 0 0 0;field 867 1500.0").Split(';')).Setting("NumberOfDecimalPlace", "3")))
        {
            Assert.Equal(1, p.LCD("USBState"));
            Assert.Equal(new[] { "X:   1.500   STOP     ", "Y:  -2.250  F: 1500   ", "Z:  30.000  S: 0      ", "           Spindle Off" }, p.Display());
        }
    }

    [Fact]
    public void The_run_key_starts_the_cycle_when_idle()
    {
        using (Pendant p = Connected(Threeaxes))
        {
            // Each line is one poll, with keys first and the wheel count second. The run key is
            // held for two polls and then released.
            p.Polls("0x001 0", "0x001 0", "0 0");
            p.Ticks(3);
            // Whole lines are counted, so the held key is shown to start the cycle only once.
            Assert.Equal(1, p.h.Printed.Split('\n').Count(l => l.Trim() == "Callbutton 128"));
        }
    }

    [Fact]
    public void The_wheel_jogs_by_speed_in_mode_1_and_by_steps_in_mode_2()
    {
        using (Pendant p = Connected(Threeaxes + ";led 152 1;led 155 1"))
        {
            p.Ticks(1);
            p.Polls("0 2");
            p.Ticks(1);
            // The average of the last 5 counts, 0.4, times the multiplier 20 at 100%.
            Assert.Contains("JogOnSpeed 0 False 8", p.h.Printed);
        }
        using (Pendant p = Connected(Threeaxes + ";led 153 1;led 156 1;led 149 1;field 23 400"))
        {
            p.Ticks(1);
            p.Polls("0 1");
            p.Ticks(1);
            // One detent of 0.01 is four steps of 1/400 on Y.
            Assert.Contains("AddLinearMoveRel 1 0.0025 4 100 False", p.h.Printed);
        }
    }

    [Fact]
    public void Settings_are_clamped_on_load_and_saved_at_shutdown()
    {
        // BackgroundTime 99 is clamped to 23, which appears as LEDido. SpeedMultiplier 0 is raised
        // to 0.001, and the missing NumberOfDecimalPlace gets 2.
        using (Pendant p = new Pendant().Setting("BackgroundTime", "99").Setting("SpeedMultiplier", "0").Load())
        {
            Assert.Equal(23, p.LCD("LEDido"));
            // The shutdown writes the clamped values back. Dispose later shuts the host down
            // again.
            p.h.host.Shutdown();
            Assert.Equal("23", p.entry.Readkey("UCR200", "BackgroundTime", ""));
            Assert.Equal("0.001", p.entry.Readkey("UCR200", "SpeedMultiplier", ""));
            Assert.Equal("2", p.entry.Readkey("UCR200", "NumberOfDecimalPlace", ""));
        }
    }

    [Fact]
    public void A_failed_open_restarts_the_sequence()
    {
        using (Pendant p = new Pendant((Threeaxes + ";pos 7.77 0 0 0 0 0").Split(';')))
        {
            // The open fails while UCR200_OPEN is set, and its value 5 shows up as Temp1 after 13
            // ticks.
            Environment.SetEnvironmentVariable("UCR200_OPEN", "5");
            p.Load();
            p.Ticks(13);
            Assert.Equal(5.0, p.LCD("Temp1"));
            Assert.Equal(1, p.LCD("OpenCounter"));
            // After 20 more ticks the plug-in is still not connected, and the display shows no
            // position.
            p.Ticks(20);
            Assert.Equal(0, p.LCD("USBState"));
            Assert.DoesNotContain(p.Display(), l => l.Contains("7.77"));
            // Clearing the variable lets the next attempt succeed. The position then shows with
            // the default two decimals, so 7.77 appears.
            Environment.SetEnvironmentVariable("UCR200_OPEN", null);
            p.Ticks(20);
            Assert.Equal(1, p.LCD("USBState"));
            Assert.StartsWith("X:    7.77", p.Display()[0]);
        }
    }

    [Fact]
    public void The_rows_show_the_enabled_axes_that_are_not_slaves()
    {
        const string Fiveaxes = Threeaxes + ";check 28 1;check 37 1";
        // Jogging B, the fifth axis, shifts the four rows by one.
        using (Pendant p = Connected(Fiveaxes + ";led 152 1;led 159 1"))
        {
            p.Ticks(1);
            // The first letter of each display line names its axis.
            Assert.Equal(new[] { "Y", "Z", "A", "B" }, p.Display().Select(l => l.Substring(0, 1)));
        }
        // A slaved to another axis is skipped.
        using (Pendant p = Connected(Fiveaxes + ";combo 1 A"))
        {
            Assert.Equal(new[] { "X", "Y", "Z", "B" }, p.Display().Select(l => l.Substring(0, 1)));
        }
    }
}
