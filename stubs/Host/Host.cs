// Stand-in for the CNC control host program. It loads every plug-in in its Plugins folder through
// Plugininterface.Entry, runs their Loop_event on a Windows Forms timer (about 50 Hz, on the GUI
// thread), and carries out one typed command per line from standard input on the GUI thread.
// It runs no G-code and simulates no machine.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Plugininterface;
using UCCNC;

namespace Host
{
    public class Host : Executer
    {
        public Dictionary<string, Entry> Plugins = new Dictionary<string, Entry>();

        public Entry Load(string file)
        {
            Entry entry = new Entry();
            if (!entry.Get_event(file, this))
            {
                Say("Cannot load " + file);
                return null;
            }
            Say("Loaded " + file + ": " + entry.Plugproperties.pluginname + " " + entry.Plugproperties.pluginversion + " by " + entry.Plugproperties.author);
            Plugins[file] = entry;
            try
            {
                entry.Init_event();
            }
            catch (Exception e)
            {
                Say("Init_event of " + file + " failed: " + (e.InnerException ?? e).Message);
                Plugins.Remove(file);
                return null;
            }
            entry.Startup_event();
            return entry;
        }

        public void Loadall()
        {
            string folder = Path.Combine(Application.StartupPath, "Plugins");
            if (!Directory.Exists(folder)) return;
            foreach (string file in Directory.GetFiles(folder, "*.dll").OrderBy(f => f))
                Load(Path.GetFileName(file));
        }

        public void Loop() { foreach (Entry e in Plugins.Values) e.Loop_event(); }

        public void Shutdown() { foreach (Entry e in Plugins.Values) e.Shutdown_event(); }

        /// <summary>A press on the host's screen is handed to every loaded plug-in.</summary>
        public override void Callbutton(int buttonnumber)
        {
            base.Callbutton(buttonnumber);
            foreach (Entry e in Plugins.Values) e.Buttonpress_event(buttonnumber, true);
        }

        public override int Showplugin(string pluginfilename) { return Plugins.ContainsKey(pluginfilename) ? Plugins[pluginfilename].Showup_event() : -1; }
        public override int Configplugin(string pluginfilename) { return Plugins.ContainsKey(pluginfilename) ? Plugins[pluginfilename].Configure_event() : -1; }

        static double Number(string s) { return double.Parse(s, CultureInfo.InvariantCulture); }

        /// <summary>Carries out one typed command. Returns false for quit.</summary>
        public bool Command(string line)
        {
            string[] w = line.Trim().Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
            if (w.Length == 0) return true;
            string rest = w.Length > 2 ? string.Join(" ", w.Skip(2)) : "";
            try
            {
                switch (w[0])
                {
                    case "button": Callbutton(int.Parse(w[1])); break;
                    case "led": SetLED(w[2] == "1", int.Parse(w[1])); break;
                    case "pos":
                        for (int i = 0; i < 6; i++) Pos[i] = Machpos[i] = i + 1 < w.Length ? Number(w[i + 1]) : 0;
                        break;
                    case "field": mainform.AS3.Setfieldtext(rest, int.Parse(w[1])); break;
                    case "jogfield": mainform.AS3jog.Setfieldtext(rest, int.Parse(w[1])); break;
                    case "check": mainform.AS3.Setcheckboxstate(w[2] == "1", int.Parse(w[1])); break;
                    case "combo": mainform.AS3.Comboselections[int.Parse(w[1])] = rest; break;
                    case "debug":
                        for (int i = 0; i < 10; i++) UC100.DebugData[i] = i + 1 < w.Length ? Number(w[i + 1]) : 0;
                        break;
                    case "load": Loadfile(line.Trim().Substring(5).Trim()); break;
                    case "cyclestart": foreach (Entry e in Plugins.Values) e.Cyclethreadstart_event(); break;
                    case "cyclefinish": foreach (Entry e in Plugins.Values) e.Cyclethreadfinish_event(); break;
                    case "show": Say("Showup_event " + Showplugin(w[1])); break;
                    case "config": Say("Configure_event " + Configplugin(w[1])); break;
                    case "quit": return false;
                    default: Say("Unknown command: " + w[0]); break;
                }
            }
            catch (Exception e) when (e is IndexOutOfRangeException || e is FormatException)
            {
                Say("Bad command: " + line.Trim());
            }
            return true;
        }

        [STAThread]
        static void Main()
        {
            Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture;
            Host host = new Host();
            Control gui = new Control();
            gui.CreateControl();
            IntPtr handle = gui.Handle;
            host.Loadall();

            System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer();
            timer.Interval = 20;
            timer.Tick += (s, e) => host.Loop();
            timer.Start();

            Thread reader = new Thread(() =>
            {
                string line;
                while ((line = Console.ReadLine()) != null)
                    if (!(bool)gui.Invoke(new Func<bool>(() => host.Command(line)))) break;
                gui.BeginInvoke(new Action(() =>
                {
                    timer.Stop();
                    host.Shutdown();
                    Application.Exit();
                }));
            });
            reader.IsBackground = true;
            reader.Start();
            Application.Run();
        }
    }
}
