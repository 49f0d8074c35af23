using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Plugininterface;

[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

/// <summary>
/// The host stand-in as its start runs it, with the plug-ins built into its Plugins folder, a
/// profile of the test's own, and what the host prints recorded.
/// </summary>
public sealed class Hosted : IDisposable
{
    public readonly Host.Host host = new Host.Host();
    readonly StringWriter output = new StringWriter();
    readonly TextWriter printed;
    readonly TextWriter stdout = Console.Out;

    public Hosted(string profile = null)
    {
        host.mainform.LS.Profilename = profile ?? "test" + Guid.NewGuid().ToString("N");
        printed = TextWriter.Synchronized(output);
        Console.SetOut(printed);
    }

    public string Printed { get { lock (printed) return output.ToString(); } }

    /// <summary>
    /// Get_event takes a file relative to Application.StartupPath + "/Plugins/", which under the
    /// test runner is not the host's folder, so the built plug-in is named relative to it. Mono
    /// resolves the path through that folder, so it has to exist.
    /// </summary>
    public static string Pluginfile(string dll)
    {
        string from = Directory.CreateDirectory(Application.StartupPath + "/Plugins/").FullName;
        string target = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../build/host/Plugins", dll));
        int depth = from.Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries).Length;
        return string.Concat(Enumerable.Repeat("../", depth)) + target.TrimStart('/');
    }

    public Entry Load(string dll) { return host.Load(Pluginfile(dll)); }

    public static object Plugin(Entry entry) { return entry.Plugproperties.plugininstance; }

    /// <summary>A field or property of a plug-in's object, public or not.</summary>
    public static object Member(object o, string name)
    {
        const BindingFlags all = BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Static;
        FieldInfo field = o.GetType().GetField(name, all);
        return field != null ? field.GetValue(o) : o.GetType().GetProperty(name, all).GetValue(o);
    }

    public static T Control<T>(Form form, string name) where T : Control { return (T)form.Controls.Find(name, true)[0]; }

    /// <summary>Waits up to five seconds for the host to print a line, pumping the GUI meanwhile.</summary>
    public bool Waitfor(string line)
    {
        for (int i = 0; i < 250 && !Printed.Contains(line); i++)
        {
            Application.DoEvents();
            Thread.Sleep(20);
        }
        return Printed.Contains(line);
    }

    /// <summary>Closes the named modal form as soon as it opens and tells whether it did.</summary>
    public static Func<bool> Closewhenshown(string formname)
    {
        bool shown = false;
        System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer();
        timer.Interval = 50;
        timer.Tick += (s, e) =>
        {
            foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
                if (f.Name == formname && f.Visible)
                {
                    shown = true;
                    timer.Stop();
                    f.Close();
                }
        };
        timer.Start();
        return () => shown;
    }

    public void Dispose()
    {
        host.Shutdown();
        Console.SetOut(stdout);
        File.Delete(host.Profilefile());
    }
}
