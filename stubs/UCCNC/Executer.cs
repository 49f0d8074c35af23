// Stand-in for the CNC control host's executer (namespace UCCNC), which the real host hands to
// every plug-in's Entry. It runs no G-code and simulates no machine: LEDs, variables, positions,
// analog values and modbus registers are plain fields that the host stand-in's commands set, and
// every call that would command the machine prints one line to stdout.
using System;
using System.Collections.Generic;
using System.IO;

namespace UCCNC
{
    public struct Functionproperties
    {
        public int functioncode;
        public string functionname;
        public string functiondescription;
    }

    public class Executer
    {
        public Mainform mainform = new Mainform();
        public bool[] LEDstates = new bool[2048];
        public double[] ivars = new double[20000];
        /// <summary>Displayed positions X, Y, Z, A, B, C.</summary>
        public double[] Pos = new double[6];
        public double[] Machpos = new double[6];
        public int[] Analoginputs = new int[8];
        public int[] Analogoutputs = new int[8];
        public ushort[] Modbus = new ushort[1024];
        public bool Moving;
        public bool Loading;
        public string Gcodefilename = "";

        /// <summary>The buttons and LEDs that the plug-ins use, by number.</summary>
        static readonly string[] Buttons = { "100 Axis X", "101 Axis Y", "102 Axis Z", "103 Axis A / Emergency stop", "104 Axis B", "105 Axis C",
            "114 Feed/Speed", "127 Reset", "128 Cycle start", "130 Stop", "132 FRO+", "133 FRO-", "134 SRO+", "135 SRO-", "144 Cycle reset",
            "159 Jog button", "160 Jog button", "161 Jog off", "164 Step 0.01", "165 Step 0.1", "166 Step 1", "167 Jog button", "168 Jog button",
            "169 Cycle stop", "220 Jog axis X", "221 Jog axis Y", "222 Jog axis Z", "223 Jog axis A", "224 Jog axis B", "225 Jog axis C",
            "226 MPG continuous", "227 MPG single step", "228 MPG multi step", "241 Step 0.001", "523 Pause", "524 Resume" };
        static readonly string[] LEDs = { "18 Idle", "25 Reset", "50 Spindle CW", "51 Spindle CCW", "54 Running", "55 Jogging", "58 Z homed",
            "62 Machine coordinates", "145 Jog off", "146 Jog continuous", "148 Step 0.001", "149 Step 0.01", "150 Step 0.1", "151 Step 1",
            "152 MPG continuous", "153 MPG single step", "154 MPG multi step", "155 Jog X", "156 Jog Y", "157 Jog Z", "158 Jog A", "159 Jog B",
            "160 Jog C", "217 Paused", "236 Jog off" };

        public static void Say(string line) { Console.WriteLine(line); }

        public bool IsMoving() { return Moving; }
        public double GetXmachpos() { return Machpos[0]; }
        public double GetYmachpos() { return Machpos[1]; }
        public double GetZmachpos() { return Machpos[2]; }
        public double GetAmachpos() { return Machpos[3]; }
        public double GetBmachpos() { return Machpos[4]; }
        public double GetCmachpos() { return Machpos[5]; }
        public double GetXpos() { return Pos[0]; }
        public double GetYpos() { return Pos[1]; }
        public double GetZpos() { return Pos[2]; }
        public double GetApos() { return Pos[3]; }
        public double GetBpos() { return Pos[4]; }
        public double GetCpos() { return Pos[5]; }

        public void StopWithDeccel() { Say("StopWithDeccel"); }
        public void Stop() { Say("Stop"); }
        public void Wait(int milliseconds) { System.Threading.Thread.Sleep(milliseconds); }
        public void Setoutpin(int portnumber, int pinnumber) { Say("Setoutpin " + portnumber + " " + pinnumber); }
        public void Clroutpin(int portnumber, int pinnumber) { Say("Clroutpin " + portnumber + " " + pinnumber); }
        public void Codesync(string code) { Say("Codesync " + code); }
        public virtual void Callbutton(int buttonnumber) { Say("Callbutton " + buttonnumber); }
        public void ChangeaxisDROvalue(int axisnumber, string val) { Say("ChangeaxisDROvalue " + axisnumber + " " + val); }
        public void Loadfile(string filename) { Say("Loadfile " + filename); Gcodefilename = filename; }
        public bool IsLoading() { return Loading; }
        public string Getgcodefilename() { return Gcodefilename; }
        public void Jogdisable(bool disable) { Say("Jogdisable " + disable); }
        public void Swapaxis(int axis1, int axis2) { Say("Swapaxis " + axis1 + " " + axis2); }
        public void Slaveaxis(int masteraxis, int slaveaxis) { Say("Slaveaxis " + masteraxis + " " + slaveaxis); }
        public void Resetswapaxis() { Say("Resetswapaxis"); }
        public void Setaxishomestate(int axis, bool Ishomed) { Say("Setaxishomestate " + axis + " " + Ishomed); }
        public long Getcodetotalruntimemsec() { return 0; }

        public bool GetLED(int LEDnumber) { return LEDstates[LEDnumber]; }
        public void SetLED(bool state, int LEDnumber) { LEDstates[LEDnumber] = state; }
        public double Getvar(int varnum) { return ivars[varnum]; }
        public void Setvar(double value, int varnum) { ivars[varnum] = value; }
        public int Getanaloginput(int channel) { return Analoginputs[channel]; }
        public int Getanalogoutput(int channel) { return Analogoutputs[channel]; }

        public ushort[] GetAllModbusArray() { return (ushort[])Modbus.Clone(); }
        public bool SetModbusregister(int Registernumber, ushort Value) { return SetModbusregisters(Registernumber, new[] { Value }); }
        public bool SetModbusregisters(int Startregister, ushort[] Values)
        {
            if (Startregister < 0 || Startregister + Values.Length > Modbus.Length) return false;
            Values.CopyTo(Modbus, Startregister);
            return true;
        }
        public bool GetModbusregister(int Registernumber, out ushort Value)
        {
            ushort[] values;
            bool ok = GetModbusregisters(Registernumber, 1, out values);
            Value = ok ? values[0] : (ushort)0;
            return ok;
        }
        public bool GetModbusregisters(int Startregister, int Registercount, out ushort[] Values)
        {
            Values = new ushort[Math.Max(Registercount, 0)];
            if (Startregister < 0 || Registercount < 0 || Startregister + Registercount > Modbus.Length) return false;
            Array.Copy(Modbus, Startregister, Values, 0, Registercount);
            return true;
        }

        /// <summary>The host stand-in overrides these three to reach its loaded plug-ins.</summary>
        public virtual void Pluginshowup(string Pluginfilename) { Showplugin(Pluginfilename); }
        public virtual int Showplugin(string pluginfilename) { return -1; }
        public virtual int Configplugin(string pluginfilename) { return -1; }

        public List<Functionproperties> Getbuttonsdescriptions() { return Describe(Buttons); }
        public List<Functionproperties> GetLEDsdescriptions() { return Describe(LEDs); }
        static List<Functionproperties> Describe(string[] table)
        {
            List<Functionproperties> list = new List<Functionproperties>();
            foreach (string row in table)
            {
                string[] parts = row.Split(new[] { ' ' }, 2);
                Functionproperties fp = new Functionproperties();
                fp.functioncode = int.Parse(parts[0]);
                fp.functionname = parts[1];
                fp.functiondescription = parts[1];
                list.Add(fp);
            }
            return list;
        }

        /// <summary>
        /// The profile is an INI file beside the host (or the test assembly), named after LS.Getprofilename(), read
        /// anew on each call so that a value written in one run is there in the next.
        /// </summary>
        public string Profilefile() { return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, mainform.LS.Getprofilename() + ".pro"); }

        public string Readkey(string section, string key, string defaultvalue)
        {
            string file = Profilefile();
            if (!File.Exists(file)) return defaultvalue;
            string current = null;
            foreach (string raw in File.ReadAllLines(file))
            {
                string line = raw.Trim();
                if (line.StartsWith("[") && line.EndsWith("]")) current = line.Substring(1, line.Length - 2);
                else if (current == section && line.StartsWith(key + "=")) return line.Substring(key.Length + 1);
            }
            return defaultvalue;
        }

        public void Writekey(string section, string key, string value)
        {
            Say("Writekey " + section + " " + key + " " + value);
            string file = Profilefile();
            List<string> lines = File.Exists(file) ? new List<string>(File.ReadAllLines(file)) : new List<string>();
            int at = lines.IndexOf("[" + section + "]");
            if (at < 0)
            {
                lines.Add("[" + section + "]");
                lines.Add(key + "=" + value);
            }
            else
            {
                int i = at + 1;
                while (i < lines.Count && !lines[i].StartsWith("[") && !lines[i].StartsWith(key + "=")) i++;
                if (i < lines.Count && lines[i].StartsWith(key + "=")) lines[i] = key + "=" + value;
                else lines.Insert(i, key + "=" + value);
            }
            File.WriteAllLines(file, lines);
        }
    }

    public class Mainform
    {
        public Screen AS3 = new Screen();
        public Screen AS3jog = new Screen();
        public Profile LS = new Profile();

        public void SendMDI(string code, bool wait) { Executer.Say("Code " + code); }
    }

    public class Profile
    {
        public string Profilename = "Default";
        public string Getprofilename() { return Profilename; }
    }
}
