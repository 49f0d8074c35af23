/*
 * Hosts one plugin assembly and also serves as the API that plugin calls back into. Get_event
 * loads the DLL from the Plugins folder under the application start path, creates its exported
 * type named UCCNCplugin, copies the name, version and author it reports into Plugproperties, and
 * stores the Executer that every later relay uses. The *_event methods then pass host events to
 * the plugin by reflection, looking up each plugin method by name, gated by the enabled flag, and
 * most of them turn failures into status codes. Init_event hands the plugin this object, and the
 * remaining public methods relay the plugin's requests to the Executer, to its main form's AS3 or
 * AS3jog objects, or straight to UC100.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

using System.Reflection;
using UCCNC;

namespace Plugininterface
{
    /// <summary>
    /// An instance holds at most one plugin: Get_event overwrites Plugproperties, so loading a
    /// second file into the same Entry replaces the first plugin's type and instance.
    /// </summary>
    public class Entry
    {
        /// <summary>
        /// Identity of the loaded plugin. An empty instance of this exact nested type is also
        /// passed to the plugin's Getproperties_event, and Get_event only accepts a reply of this
        /// same type. The attribute hides the class from editor completion lists, not from code.
        /// </summary>
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        public class Pluginproperties
        {
            /// <summary>
            /// Filled from the plugin's Getproperties_event reply, as are pluginversion and author;
            /// the remaining fields are set by Get_event itself.
            /// </summary>
            public string pluginname;
            public string pluginversion;
            public string author;
            public string pluginfilename;
            /// <summary>
            /// Target type for every InvokeMember call in this class; it stays null until Get_event
            /// finds a matching type, so any event method called before that throws
            /// NullReferenceException.
            /// </summary>
            public Type plugintype;
            /// <summary>
            /// Object created by Activator.CreateInstance; every reflected call is made on this one
            /// instance, so plugin state persists between events.
            /// </summary>
            public object plugininstance;
        }

        /// <summary>
        /// Assigned on entry to Get_event, whether or not loading succeeds. Every host API method
        /// below dereferences it, directly or through mainform.
        /// </summary>
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        public Executer exec;

        /// <summary>
        /// Copy target for the Executer's button and LED descriptions, so the lists given to
        /// plugins hold this nested struct instead of UCCNC.Functionproperties.
        /// </summary>
        public struct Functionproperties
        {
            public int functioncode;
            public string functionname;
            public string functiondescription;
        }

        /// <summary>
        /// Created eagerly so Get_event can write into it without a null check; its fields stay
        /// null until a plugin is found.
        /// </summary>
        public Pluginproperties Plugproperties = new Pluginproperties();

        /// <summary>
        /// Checked by every *_event method after Get_event; when false they skip the plugin call
        /// and return -2, or null for Informplugin_event, or do nothing for the void ones.
        /// </summary>
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        public bool enabled = true;
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        public bool callstartup = true;

        /// <summary>
        /// Returns true only when a type named UCCNCplugin was found and its Getproperties_event
        /// completed with a usable reply. Must run before any other member, because it sets exec
        /// and Plugproperties.
        /// </summary>
        public bool Get_event(string pluginfilename, Executer exec)
           {
               bool found = false;
               // Stored before the try, so exec is set even when this call returns false.
               this.exec = exec;

               // Sent to the plugin as the single argument of Getproperties_event; the plugin is
               // expected to fill it and return it or another instance of the same type.
               Pluginproperties reply = new Pluginproperties();
               try
               {
                   Assembly SampleAssembly;
                   // The path is built as start path + "/Plugins/" + pluginfilename, so
                   // pluginfilename is a bare file name relative to that folder. A missing or
                   // invalid file makes LoadFile throw, and the catch returns false.
                   SampleAssembly = Assembly.LoadFile(Application.StartupPath + "/Plugins/" + pluginfilename);
                   // Only public types are listed, so a non-public UCCNCplugin class is never
                   // matched.
                   Type[] types = SampleAssembly.GetExportedTypes();

                   // The loop does not break on a match: if several exported types share the
                   // simple name, each one is instantiated and queried in turn and the last one
                   // stays in Plugproperties.
                   for (int i = 0; i < types.Length; i++)
                   {
                       Type objType = types[i];
                       // Matches the simple type name only, so the namespace of the plugin class
                       // does not matter.
                       if (objType.Name == "UCCNCplugin")
                       {
                           Plugproperties.plugintype = objType;
                           Plugproperties.pluginfilename = pluginfilename;
                           // Needs a public parameterless constructor; otherwise CreateInstance
                           // throws and the method returns false.
                           Plugproperties.plugininstance = Activator.CreateInstance(objType);
                           // Set before the properties call; if that call throws, the catch still
                           // returns false while plugintype and plugininstance remain set.
                           found = true;
                           // InvokeMember with InvokeMethod and the default binder looks up a
                           // public instance method named Getproperties_event that accepts one
                           // Pluginproperties argument; its return value comes back as obj.
                           object obj = Plugproperties.plugintype.InvokeMember("Getproperties_event", BindingFlags.InvokeMethod, null, Plugproperties.plugininstance,
                               new object[] { reply });

                           // as yields null when the plugin returns nothing or an object of
                           // another type; the next line then throws NullReferenceException, which
                           // the catch turns into false.
                           reply = obj as Pluginproperties;
                           // Only name, version and author are taken from the reply; the filename,
                           // type and instance set above are not overwritten by it.
                           Plugproperties.pluginname = reply.pluginname;
                           Plugproperties.pluginversion = reply.pluginversion;
                           Plugproperties.author = reply.author;

                       }
                   }
                   // false here means the file loaded but exported no type named UCCNCplugin.
                   return found;
               }
               catch (Exception)
               {
                   // Covers load, construction, lookup and reply failures alike; the caller cannot
                   // tell them apart.
                   return false;
               }
           }

        /// <summary>
        /// Passes this Entry to the plugin's Init_event so it can call the host API below. There is
        /// no try here, so a plugin exception reaches the caller, wrapped by reflection in a
        /// TargetInvocationException.
        /// </summary>
        public void Init_event()
        {
            if (enabled) Plugproperties.plugintype.InvokeMember("Init_event", BindingFlags.InvokeMethod, null, Plugproperties.plugininstance, new object[] { this });
        }

        /// <summary>
        /// Failures are swallowed entirely and no status is returned, so a broken Startup_event is
        /// invisible to the caller.
        /// </summary>
        public void Startup_event()
        {
            if (enabled)
            {
                try
                {
                    Plugproperties.plugintype.InvokeMember("Startup_event", BindingFlags.InvokeMethod, null, Plugproperties.plugininstance, new object[] { });
                }
                catch (Exception) { }
            }
        }

        /// <returns>-1 means error in the plugin, 0 means ok, -2 means disabled</returns>
        public int Showup_event()
        {
            // Only an exception produces -1; any value the plugin method returns is discarded.
            if (enabled)
            {
                try
                {
                    // An empty argument array means the plugin method must take no parameters; a
                    // signature mismatch throws MissingMethodException, which also maps to -1.
                    Plugproperties.plugintype.InvokeMember("Showup_event", BindingFlags.InvokeMethod, null, Plugproperties.plugininstance, new object[] { });
                    return 0;
                }
                catch (Exception)
                {
                    return -1;  //Error in plugin
                }
            }
            else return -2;  //Disabled
        }

        /// <returns>-1 means error in the plugin, 0 means ok, -2 means disabled</returns>
        public int Shutdown_event()
        {
            // Same pattern as Showup_event: -2 when disabled, -1 on any exception, 0 otherwise.
            if (enabled)
            {
                try
                {
                    Plugproperties.plugintype.InvokeMember("Shutdown_event", BindingFlags.InvokeMethod , null, Plugproperties.plugininstance, new object[] { });
                    return 0;
                }
                catch (Exception)
                {
                    return -1;
                }
            }
            else return -2;
        }

        /// <returns>-1 means error in the plugin, 0 means ok, -2 means disabled</returns>
        public int Loop_event()
        {
            // Exceptions from the plugin call are handled by the inner catch as -1; anything
            // reaching this outer catch yields -2, the same code as disabled.
            try
            {
                if (enabled)
                {
                    try
                    {
                        Plugproperties.plugintype.InvokeMember("Loop_event", BindingFlags.InvokeMethod, null, Plugproperties.plugininstance, new object[] { });
                        return 0;
                    }
                    catch (Exception) { return -1;}
                }
            }
            catch (Exception) { return -2; }
            // Reached only when enabled is false.
            return -2;
        }

        /// <returns>-1 means error in the plugin, 0 means ok, -2 means disabled</returns>
        public int Configure_event()
        {
            // Same status mapping as Showup_event.
            if (enabled)
            {
                try
                {
                    Plugproperties.plugintype.InvokeMember("Configure_event", BindingFlags.InvokeMethod, null, Plugproperties.plugininstance, new object[] { });
                    return 0;
                }
                catch (Exception)
                {
                    return -1;
                }
            }
            else return -2;
        }

        /// <returns>-1 means error in the plugin, 0 means ok, -2 means disabled</returns>
        public int Buttonpress_event(int buttonnumber, bool onscreen)
        {
            if (enabled)
            {
                try
                {
                    // The argument array must match the plugin's parameters in order and type
                    // (int, then bool); otherwise the lookup fails and -1 is returned.
                    Plugproperties.plugintype.InvokeMember("Buttonpress_event", BindingFlags.InvokeMethod, null, Plugproperties.plugininstance, new object[] { buttonnumber, onscreen });
                    return 0;
                }
                catch (Exception) { return -1; }
            }
            else return -2;
        }

        /// <returns>-1 means error in the plugin, 0 means ok, -2 means disabled</returns>
        public int Textfieldclick_event(int labelnumber, bool Ismainscreen)
        {
            if (enabled)
            {
                try
                {
                    // Forwards the label number and screen flag in the same order the plugin's
                    // method must declare them.
                    Plugproperties.plugintype.InvokeMember("Textfieldclick_event", BindingFlags.InvokeMethod, null, Plugproperties.plugininstance, new object[] { labelnumber, Ismainscreen });

                    return 0;
                }
                catch (Exception) { return -1; }
            }
            else return -2;
        }

        /// <returns>-1 means error in the plugin, 0 means ok, -2 means disabled</returns>
        public int Textfieldtexttyped_event(int labelnumber, bool Ismainscreen, string text)
        {
            if (enabled)
            {
                try
                {
                    // text is passed on unchanged, including null or an empty string.
                    Plugproperties.plugintype.InvokeMember("Textfieldtexttyped_event", BindingFlags.InvokeMethod, null, Plugproperties.plugininstance, new object[] { labelnumber, Ismainscreen, text });

                    return 0;
                }
                catch (Exception) { return -1; }
            }
            else return -2;
        }

        /// <returns>-1 means error in the plugin, 0 means ok, -2 means disabled</returns>
        public int Cyclethreadstart_event()
        {
            if (enabled)
            {
                try
                {
                    // Same status mapping as the other void-style events.
                    Plugproperties.plugintype.InvokeMember("Cyclethreadstart_event", BindingFlags.InvokeMethod, null, Plugproperties.plugininstance, new object[] { });
                    return 0;
                }
                catch (Exception) { return -1; }
            }
            else return -2;
        }

        /// <returns>-1 means error in the plugin, 0 means ok, -2 means disabled</returns>
        public int Cyclethreadfinish_event()
        {
            if (enabled)
            {
                try
                {
                    // Same status mapping as Cyclethreadstart_event.
                    Plugproperties.plugintype.InvokeMember("Cyclethreadfinish_event", BindingFlags.InvokeMethod, null, Plugproperties.plugininstance, new object[] { });
                    return 0;
                }
                catch (Exception) { return -1; }
            }
            else return -2;
        }
        
        /// <returns>The plugin's reply, or null on error or when disabled</returns>
        public object Informplugin_event(object Message)
        {
            // The only event method that hands back the plugin's return value.
            if (enabled)
            {
                try
                {
                    // A plugin method declared void makes InvokeMember return null, which the
                    // caller cannot tell apart from an error or a disabled plugin.
                    return Plugproperties.plugintype.InvokeMember("Informplugin_event", BindingFlags.InvokeMethod, null, Plugproperties.plugininstance, new object[] { Message });
                }
                catch (Exception) { return null;}
            }
            else return null;

        }

        /// <summary>
        /// Same delivery as Informplugin_event, but the plugin's return value is discarded and
        /// failures are silent.
        /// </summary>
        public void Informplugins_event(object Message)
        {
            if (enabled)
            {
                try
                {
                    Plugproperties.plugintype.InvokeMember("Informplugins_event", BindingFlags.InvokeMethod, null, Plugproperties.plugininstance, new object[] { Message });
                }
                catch (Exception) { }
            }
        }

        /// <summary>
        /// From here on are the host calls the plugin makes through the Entry it received in
        /// Init_event. Each relays to exec or its mainform, so it needs Get_event to have run
        /// first.
        /// </summary>
        public bool IsMoving() { return exec.IsMoving(); }

        /// <returns>machine position in X</returns>
        public double GetXmachpos() { return exec.GetXmachpos(); }
        /// <summary>
        /// Same relay as GetXmachpos for the other axes; the displayed-position variants follow
        /// below.
        /// </summary>
        public double GetYmachpos() { return exec.GetYmachpos(); }
        public double GetZmachpos() { return exec.GetZmachpos(); }
        public double GetAmachpos() { return exec.GetAmachpos(); }
        public double GetBmachpos() { return exec.GetBmachpos(); }
        public double GetCmachpos() { return exec.GetCmachpos(); }

        /// <returns>The displayed position in X</returns>
        public double GetXpos() { return exec.GetXpos(); }
        /// <summary>
        /// Same relay as GetXpos for the other axes.
        /// </summary>
        public double GetYpos() { return exec.GetYpos(); }
        public double GetZpos() { return exec.GetZpos(); }
        public double GetApos() { return exec.GetApos(); }
        public double GetBpos() { return exec.GetBpos(); }
        public double GetCpos() { return exec.GetCpos(); }

        public void StopWithDeccel() { exec.StopWithDeccel(); }

        public void Stop() { exec.Stop(); }

        public void Wait(int milliseconds) { exec.Wait(milliseconds); }

        /// <summary>
        /// Port and pin numbers are forwarded unchecked; Clroutpin takes the same pair in the same
        /// order.
        /// </summary>
        public void Setoutpin(int portnumber, int pinnumber) { exec.Setoutpin(portnumber, pinnumber); }
        public void Clroutpin(int portnumber, int pinnumber) { exec.Clroutpin(portnumber, pinnumber); }

        /// <summary>
        /// Sends an MDI command
        /// </summary>
        public void Code(string code) { exec.mainform.SendMDI(code, false); }

        /// <summary>
        /// Sends a command directly.
        /// </summary>
        public void Codesync(string code) { exec.Codesync(code); }

        /// <summary>
        /// Calls a function button by its function number
        /// </summary>
        public void Callbutton(int buttonnumber) { exec.Callbutton(buttonnumber); }

        public string Readkey(string section, string key, string defaultvalue) { return exec.Readkey(section, key, defaultvalue); }

        public void Writekey(string section, string key, string value) { exec.Writekey(section, key, value); }

        /// <summary>
        /// Returns the text within a field with a specific fieldnumber.
        /// AS3 if isAS3=true, otherwise jog field.
        /// </summary>
        public string Getfield(bool isAS3, int fieldnumber)
        {
            // Every method below with an isAS3 parameter follows this split: true goes to
            // exec.mainform.AS3, false to exec.mainform.AS3jog, and the remaining arguments are
            // forwarded in the same order. No third target exists.
            if (isAS3)
            {
                return exec.mainform.AS3.Getfield(fieldnumber);
            }
            else
            {
                return exec.mainform.AS3jog.Getfield(fieldnumber);
            }
        }

        /// <summary>
        /// Sets the text of a field with a specific field number.
        /// AS3 if isAS3=true, otherwise jog field.
        /// </summary>
        public void Setfield(bool isAS3, double val, int fieldnumber)
        {
            // Takes a double here, while Setfieldtext takes a string; in both, the value comes
            // before the field number.
            if (isAS3)
            {
                exec.mainform.AS3.Setfield(val, fieldnumber);
            }
            else
            {
                exec.mainform.AS3jog.Setfield(val, fieldnumber);
            }
        }

        /// <summary>
        /// Sets the text of a field with a specific field number.
        /// AS3 if isAS3=true, otherwise jog field.
        /// </summary>
        public void Setfieldtext(bool isAS3, string val, int fieldnumber)
        {
            if (isAS3)
            {
                exec.mainform.AS3.Setfieldtext(val, fieldnumber);
            }
            else
            {
                exec.mainform.AS3jog.Setfieldtext(val, fieldnumber);
            }
        }

        /// <summary>
        /// The value is passed as a string; any parsing happens in the Executer.
        /// </summary>
        public void ChangeaxisDROvalue(int axisnumber, string val) { exec.ChangeaxisDROvalue(axisnumber, val); }

        /// <summary>
        /// Validates the value within a field.
        /// AS3 if isAS3=true, otherwise jog field
        /// </summary>
        public void Validatefield(bool isAS3, int fieldnumber)
        {
            if (isAS3)
            {
                exec.mainform.AS3.Validatefield(fieldnumber);
            }
            else
            {
                exec.mainform.AS3jog.Validatefield(fieldnumber);
            }
        }

        /// <summary>
        /// AS3 and jog fields focused out.
        /// </summary>
        public void Focusoutoffield()
        {
            // Applied to AS3 first, then AS3jog, with no isAS3 choice; an exception from the first
            // call skips the second.
            exec.mainform.AS3.Focusoutoffield();
            exec.mainform.AS3jog.Focusoutoffield();
        }
        /// <summary>
        /// GetMaxLED gives the highest LED number the Executer's state array can hold.
        /// </summary>
        public bool GetLED(int LEDnumber) { return exec.GetLED(LEDnumber); }

        /// <summary>
        /// Argument order is state first, then LED number, the reverse of the order in the LED
        /// name.
        /// </summary>
        public void SetLED(bool state, int LEDnumber) { exec.SetLED(state, LEDnumber); }

        /// <summary>
        /// Both button reads go to AS3 only; there is no AS3jog path for them.
        /// </summary>
        public bool Getbutton(int buttonumber) { return exec.mainform.AS3.Getbutton(buttonumber); }

        public bool Getbuttonstate(int buttonumber) { return exec.mainform.AS3.Getbuttonstate(buttonumber); }

        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public void Addlist(bool isAS3, string labelfont, string textalign, int fontsize, int fontcolor, int posX, int posY, int Width, int Height, int labelnumber, int layernumber)
        {
            if (isAS3)
            {
                // isAS3 itself is not forwarded; the other ten arguments keep their order.
                exec.mainform.AS3.Addlist(labelfont, textalign, fontsize, fontcolor, posX, posY, Width, Height, labelnumber, layernumber);
            }
            else
            {
                exec.mainform.AS3jog.Addlist(labelfont, textalign, fontsize, fontcolor, posX, posY, Width, Height, labelnumber, layernumber);
            }
        }

        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public void Additemtolist(bool isAS3, string val, int labelnumber)
        {
            if (isAS3)
            {
                exec.mainform.AS3.Additemtolist(val, labelnumber);
            }
            else
            {
                exec.mainform.AS3jog.Additemtolist(val, labelnumber);
            }
        }

        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public void Addcomboboxitem(bool isAS3, string val, int labelnumber)
        {
            // Clearcomboboxitems, Addcomboboxitem and Validatenewcomboboxitems are separate relays
            // and none calls another, so the plugin decides the order in which they run.
            if (isAS3)
            {
                exec.mainform.AS3.Addcomboboxitem(val, labelnumber);
            }
            else
            {
                exec.mainform.AS3jog.Addcomboboxitem(val, labelnumber);
            }
        }

        public void Clearcomboboxitems(bool isAS3, int labelnumber)
        {
            if (isAS3)
            {
                exec.mainform.AS3.Clearcomboboxitems(labelnumber);
            }
            else
            {
                exec.mainform.AS3jog.Clearcomboboxitems(labelnumber);
            }
        }

        public void Validatenewcomboboxitems(bool isAS3, int labelnumber)
        {
            if (isAS3)
            {
                exec.mainform.AS3.Validatenewcomboboxitems(labelnumber);
            }
            else
            {
                exec.mainform.AS3jog.Validatenewcomboboxitems(labelnumber);
            }
        }

        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public void Clearlist(bool isAS3, int labelnumber)
        {
            if (isAS3)
            {
                exec.mainform.AS3.Clearlist(labelnumber);
            }
            else
            {
                exec.mainform.AS3jog.Clearlist(labelnumber);
            }
        }

        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public int Getselectedindexinlist(bool isAS3, int labelnumber)
        {
            // The index comes back unchanged from the chosen target.
            if (isAS3)
            {
                return exec.mainform.AS3.Getselectedindexinlist(labelnumber);
            }
            else
            {
                return exec.mainform.AS3jog.Getselectedindexinlist(labelnumber);
            }
        }

        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public void Addbutton(bool isAS3, double x, double y, double w, double h, bool toggletype, bool blinktype, int picturenumber, int buttonnumber, int layernumber)
        {
            if (isAS3)
            {
                exec.mainform.AS3.Addbutton(x, y, w, h, toggletype, blinktype, picturenumber, buttonnumber, layernumber);
            }
            else
            {
                exec.mainform.AS3jog.Addbutton(x, y, w, h, toggletype, blinktype, picturenumber, buttonnumber, layernumber);
            }
        }

        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public void Addcolorpick(bool isAS3, double x, double y, double w, double h, int LEDnumber, int layernumber)
        {
            if (isAS3)
            {
                exec.mainform.AS3.Addcolorpick(x, y, w, h, LEDnumber, layernumber);
            }
            else
            {
                exec.mainform.AS3jog.Addcolorpick(x, y, w, h, LEDnumber, layernumber);
            }
        }

        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public void Setcolorpickercolor(bool isAS3, int theColor, int IDnumber)
        {
            // Takes an IDnumber where Getcolorpickercolor takes a labelnumber; both are forwarded
            // exactly as given.
            if (isAS3)
            {
                exec.mainform.AS3.Setcolorpickercolor(theColor, IDnumber);
            }
            else
            {
                exec.mainform.AS3jog.Setcolorpickercolor(theColor, IDnumber);
            }
        }

        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public int Getcolorpickercolor(bool isAS3, int labelnumber)
        {
            if (isAS3)
            {
                return exec.mainform.AS3.Getcolorpickercolor(labelnumber);
            }
            else
            {
                return exec.mainform.AS3jog.Getcolorpickercolor(labelnumber);
            }
        }

        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public void Addled(bool isAS3, double x, double y, double w, double h, int picturenumber, int LEDnumber, int layernumber)
        {
            if (isAS3)
            {
                exec.mainform.AS3.Addled(x, y, w, h, picturenumber, LEDnumber, layernumber);
            }
            else
            {
                exec.mainform.AS3jog.Addled(x, y, w, h, picturenumber, LEDnumber, layernumber);
            }
        }

        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public void Addbackground(bool isAS3, double x, double y, double w, double h, int picturenumber, int backgroundnumber, int layernumber)
        {
            if (isAS3)
            {
                exec.mainform.AS3.Addbackground(x, y, w, h, picturenumber, backgroundnumber, layernumber);
            }
            else
            {
                exec.mainform.AS3jog.Addbackground(x, y, w, h, picturenumber, backgroundnumber, layernumber);
            }
        }

        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public void Switchbutton(bool isAS3, bool Ison, int Buttonnumber)
        {
            if (isAS3)
            {
                exec.mainform.AS3.Switchbutton(Ison, Buttonnumber);
            }
            else
            {
                exec.mainform.AS3jog.Switchbutton(Ison, Buttonnumber);
            }
        }
        
        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public void Sendallbuttonsup(bool isAS3)
        {
            if (isAS3)
            {
                exec.mainform.AS3.Sendallbuttonsup();
            }
            else
            {
                exec.mainform.AS3jog.Sendallbuttonsup();
            }
        }

        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public void Addfill(bool isAS3, int fillcolor, int posX, int posY, int sizeX, int sizeY, double transparency, int labelnumber, int layernumber)
        {
            // transparency is the only double argument; the position and size values are ints.
            if (isAS3)
            {
                exec.mainform.AS3.Addfill(fillcolor, posX, posY, sizeX, sizeY, transparency, labelnumber, layernumber);
            }
            else
            {
                exec.mainform.AS3jog.Addfill(fillcolor, posX, posY, sizeX, sizeY, transparency, labelnumber, layernumber);
            }
        }

        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public void AddFENBENOR(bool isAS3, int fillcolor, int posX, int posY, int sizeX, int sizeY, int labelnumber, int layernumber)
        {
            if (isAS3)
            {
                exec.mainform.AS3.AddFENBENOR(fillcolor, posX, posY, sizeX, sizeY, labelnumber, layernumber);
            }
            else
            {
                exec.mainform.AS3jog.AddFENBENOR(fillcolor, posX, posY, sizeX, sizeY, labelnumber, layernumber);
            }
        }

        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public void Addcombobox(bool isAS3, int posX, int posY, int Width, int fontsize, int fontcolor, int Numberofaxis, int labelnumber, int layernumber)
        {
            // Numberofaxis and the other ints are forwarded unchanged to the chosen target.
            if (isAS3)
            {
                exec.mainform.AS3.Addcombobox(posX, posY, Width, fontsize, fontcolor, Numberofaxis, labelnumber, layernumber);
            }
            else
            {
                exec.mainform.AS3jog.Addcombobox(posX, posY, Width, fontsize, fontcolor, Numberofaxis, labelnumber, layernumber);
            }
        }

        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public void Addlabel(bool isAS3, string labeltext, string labelfont, string textalign, int fontsize, int fontcolor, int posX, int posY, int layernumber)
        {
            if (isAS3)
            {
                exec.mainform.AS3.Addlabel(labeltext, labelfont, textalign, fontsize, fontcolor, posX, posY, layernumber);
            }
            else
            {
                exec.mainform.AS3jog.Addlabel(labeltext, labelfont, textalign, fontsize, fontcolor, posX, posY, layernumber);
            }
        }

        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public void Addcodeview(bool isAS3, string labeltext, string labelfont, string textalign, int fontsize, int fontcolor, int posX, int posY, int Width, int Height, int layernumber)
        {
            if (isAS3)
            {
                exec.mainform.AS3.Addcodeview(labeltext, labelfont, textalign, fontsize, fontcolor, posX, posY, Width, Height, layernumber);
            }
            else
            {
                exec.mainform.AS3jog.Addcodeview(labeltext, labelfont, textalign, fontsize, fontcolor, posX, posY, Width, Height, layernumber);
            }
        }

        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public void Addcheckbox(bool isAS3, string labeltext, string labelfont, int fontsize, int fontcolor, int posX, int posY, int boxnumber, int layernumber)
        {
            if (isAS3)
            {
                exec.mainform.AS3.Addcheckbox(labeltext, labelfont, fontsize, fontcolor, posX, posY, boxnumber, layernumber);
            }
            else
            {
                exec.mainform.AS3jog.Addcheckbox(labeltext, labelfont, fontsize, fontcolor, posX, posY, boxnumber, layernumber);
            }
        }

        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public string Getcomboboxselection(bool isAS3, int labelnumber)
        {
            if (isAS3)
            {
                return exec.mainform.AS3.Getcomboboxselection(labelnumber);
            }
            else
            {
                return exec.mainform.AS3jog.Getcomboboxselection(labelnumber);
            }
        }

        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public void Updatecomboboxselection(bool isAS3, int selectedindex, int labelnumber)
        {
            if (isAS3)
            {
                exec.mainform.AS3.Updatecomboboxselection(selectedindex, labelnumber);
            }
            else
            {
                exec.mainform.AS3jog.Updatecomboboxselection(selectedindex, labelnumber);
            }
        }        

        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public bool Getcheckboxstate(bool isAS3, int checkboxnumber)
        {
            // Reads and writes of a checkbox go to the same target only when both calls pass the
            // same isAS3 value.
            if (isAS3)
            {
                return exec.mainform.AS3.Getcheckboxstate(checkboxnumber);
            }
            else
            {
                return exec.mainform.AS3jog.Getcheckboxstate(checkboxnumber);
            }
        }

        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public void Setcheckboxstate(bool isAS3, bool Ison, int Boxnumber)
        {
            if (isAS3)
            {
                exec.mainform.AS3.Setcheckboxstate(Ison, Boxnumber);
            }
            else
            {
                exec.mainform.AS3jog.Setcheckboxstate(Ison, Boxnumber);
            }
        }
       
        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public int Getfieldint(bool isAS3, int labelnumber)
        {
            if (isAS3)
            {
                // Getfieldint and Getfielddouble read the same field number as typed values; any
                // conversion happens in the target.
                return exec.mainform.AS3.Getfieldint(labelnumber);
            }
            else
            {
                return exec.mainform.AS3jog.Getfieldint(labelnumber);
            }
        }

        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public double Getfielddouble(bool isAS3, int labelnumber)
        {
            if (isAS3)
            {
                return exec.mainform.AS3.Getfielddouble(labelnumber);
            }
            else
            {
                return exec.mainform.AS3jog.Getfielddouble(labelnumber);
            }
        }
       
        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public void Addtab(bool isAS3, string labeltext, string labelfont, string textalign, int fontsize, int fontcolor, int posX, int posY, int labelwidth, int labelheight, int picturenumber, int labelnumber, int parentnumber)
        {
            // parentnumber is the last argument, after the tab's own labelnumber.
            if (isAS3)
            {
                exec.mainform.AS3.Addtab(labeltext, labelfont, textalign, fontsize, fontcolor, posX, posY, labelwidth, labelheight, picturenumber, labelnumber, parentnumber);
            }
            else
            {
                exec.mainform.AS3jog.Addtab(labeltext, labelfont, textalign, fontsize, fontcolor, posX, posY, labelwidth, labelheight, picturenumber, labelnumber, parentnumber);
            }
        }

        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public void selectlayer(bool isAS3, int layernumber)
        {
            if (isAS3)
            {
                exec.mainform.AS3.selectlayer(layernumber);
            }
            else
            {
                exec.mainform.AS3jog.selectlayer(layernumber);
            }
        }
        
        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public void Addfield(bool isAS3, string labeltext, string labelfont, string textalign, int fontsize, int fontcolor, double posX, double posY, int intextboxwidth, string type, double min, double max, int labelnumber, int parentnumber)
        {
            // Positions are doubles here, while Addmdi takes int positions; type, min and max are
            // forwarded as given.
            if (isAS3)
            {
                exec.mainform.AS3.Addfield(labeltext, labelfont, textalign, fontsize, fontcolor, posX, posY, intextboxwidth, type, min, max, labelnumber, parentnumber);
            }
            else
            {
                exec.mainform.AS3jog.Addfield(labeltext, labelfont, textalign, fontsize, fontcolor, posX, posY, intextboxwidth, type, min, max, labelnumber, parentnumber);
            }
        }

        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public void Filterfieldtext(bool isAS3, string val, int labelnumber)
        {
            if (isAS3)
            {
                exec.mainform.AS3.Filterfieldtext(val, labelnumber);
            }
            else
            {
                exec.mainform.AS3jog.Filterfieldtext(val, labelnumber);
            }
        }
        
        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public void Addmdi(bool isAS3, string labeltext, string labelfont, string textalign, int fontsize, int fontcolor, int posX, int posY, int intextboxwidth, int labelnumber, int parentnumber)
        {
            if (isAS3)
            {
                exec.mainform.AS3.Addmdi(labeltext, labelfont, textalign, fontsize, fontcolor, posX, posY, intextboxwidth, labelnumber, parentnumber);
            }
            else
            {
                exec.mainform.AS3jog.Addmdi(labeltext, labelfont, textalign, fontsize, fontcolor, posX, posY, intextboxwidth, labelnumber, parentnumber);
            }
        }

        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public void Addtoolpath(bool isAS3, int x, int y, int width, int height, int layer)
        {
            if (isAS3)
            {
                exec.mainform.AS3.Addtoolpath(x, y, width, height, layer);
            }
            else
            {
                exec.mainform.AS3jog.Addtoolpath(x, y, width, height, layer);
            }
        }

        /// <summary>
        /// AS3 if isAS3=true, otherwise jog labels.
        /// </summary>
        public void Addslider(bool isAS3, int x, int y, int length, int colorcode1, int colorcode2, int minvalue, int maxvalue, bool isvertical, int fieldnumber, int layernumber)
        {
            if (isAS3)
            {
                exec.mainform.AS3.Addslider(x, y, length, colorcode1, colorcode2, minvalue, maxvalue, isvertical, fieldnumber, layernumber);
            }
            else
            {
                exec.mainform.AS3jog.Addslider(x, y, length, colorcode1, colorcode2, minvalue, maxvalue, isvertical, fieldnumber, layernumber);
            }
        }

        /// <summary>
        /// Sets the value on AS3 and then on AS3jog, with no isAS3 choice.
        /// </summary>
        public void Setslider(int value, int fieldnumber)
        {
            exec.mainform.AS3.Setslider(value, fieldnumber);
            exec.mainform.AS3jog.Setslider(value, fieldnumber);
        }

        public void Loadfile(string filename) { exec.Loadfile(filename); }

        public bool IsLoading() { return exec.IsLoading(); }

        /// <summary>
        /// Relays to exec.Jogdisable; the names differ but the flag is passed through unchanged.
        /// </summary>
        public void Disablejog(bool disable) { exec.Jogdisable(disable); }

        /// <summary>
        /// GetMaxVar gives the highest variable number, taken from the length of exec.ivars.
        /// </summary>
        public double Getvar(int varnum) { return exec.Getvar(varnum); }

        /// <summary>
        /// Value comes before the variable number, the reverse of the order Getvar's name suggests.
        /// </summary>
        public void Setvar(double value, int varnum) { exec.Setvar(value, varnum); }


        /// <summary>
        /// Channel numbers are forwarded unchecked for both analog reads.
        /// </summary>
        public int Getanaloginput(int channel) { return exec.Getanaloginput(channel); }

        public int Getanalogoutput(int channel) { return exec.Getanalogoutput(channel); }


        /// <summary>
        /// Sets the homed state of a single axis by its number.
        /// </summary>
        public void Setaxishomestate(int axis, bool Ishomed) { exec.Setaxishomestate(axis, Ishomed); }

        /// <summary>
        /// Used to send laser picture coordinate data to the machine
        /// </summary>
        public struct LaserPictureData
        {
            public int LaserMode;          // mode of the laser function
            public double StartPosX;       // Coordinates of the leftmost edge of the laser picture
            public double StartPosY;
            public double Feed;            // Feed of the laser picture
            public double PointXsize;      // Size of an individual laser data point (1 pixel) in X-axis
            public double PointYsize;      // Size of an individual laser data point (1 pixel) in Y-axis 
            /// <summary>
            /// Requires unsafe compilation. SetPictureData does not copy this pointer; the
            /// brightness values travel in the separate jagged array instead.
            /// </summary>
            public unsafe byte* BrightnessData;  // Pointer to the transfer buffer
            public int ArrayXsize;         // X-axis size of data array (X-pixels in picture)
            public int ArrayYsize;         // Y-axis size of data array (Y-pixels in picture)
        };

        /// <summary>
        /// Copies the plain fields into UC100's own struct and passes the brightness rows alongside
        /// it.
        /// </summary>
        public int SetPictureData(LaserPictureData _LaserPictureData, byte[][] BrightnessDataInput)
        {
            // A new UC100 struct whose BrightnessData keeps its default value.
            UC100.LaserPictureData udata = new UC100.LaserPictureData();
            udata.LaserMode = _LaserPictureData.LaserMode;
            udata.StartPosX = _LaserPictureData.StartPosX;
            udata.StartPosY = _LaserPictureData.StartPosY;
            udata.Feed = _LaserPictureData.Feed;
            udata.PointXsize = _LaserPictureData.PointXsize;
            udata.PointYsize = _LaserPictureData.PointYsize;
            udata.ArrayXsize = _LaserPictureData.ArrayXsize;
            // Eight fields are copied one by one; BrightnessData is the only field of the struct
            // left out.
            udata.ArrayYsize = _LaserPictureData.ArrayYsize;

            // UC100's int result is returned unchanged.
            return UC100.SetPictureData(udata, BrightnessDataInput);
        }

        /// <summary>
        /// Returns a long count of milliseconds taken straight from the Executer.
        /// </summary>
        public long Getcodetotalruntimemsec() { return exec.Getcodetotalruntimemsec(); }

        public void GetDebugData(ref double D1, ref double D2, ref double D3, ref double D4, ref double D5, ref double D6, ref double D7, ref double D8, ref double D9, ref double D10)
        {
            // The ten ref doubles are passed straight to UC100, which writes them; the values the
            // caller put in may be overwritten.
            UC100.GetDebugData(ref D1, ref D2, ref D3, ref D4, ref D5, ref D6, ref D7, ref D8, ref D9, ref D10);
        }

        /// <summary>
        /// Axis numbers are forwarded unchecked; Resetswapaxis undoes swaps through the same
        /// Executer.
        /// </summary>
        public void Swapaxis(int axis1, int axis2) { exec.Swapaxis(axis1, axis2); }

        /// <summary>
        /// Master axis comes first, then the slave axis.
        /// </summary>
        public void Slaveaxis(int masteraxis, int slaveaxis) { exec.Slaveaxis(masteraxis, slaveaxis); }

        public void Resetswapaxis() { exec.Resetswapaxis(); }

        /// <summary>
        /// Returns nothing, while Showplugin relays the same kind of request and returns the
        /// Executer's int.
        /// </summary>
        public void Pluginshowup(string Pluginfilename) { exec.Pluginshowup(Pluginfilename); }

        /// <summary>
        /// Returns the highest possible LED number.
        /// </summary>
        public int GetMaxLED() { return exec.LEDstates.Length - 1; }

        /// <summary>
        /// Returns the highest possible variable number.
        /// </summary>
        public int GetMaxVar() { return exec.ivars.Length - 1; }

        /// <summary>
        /// Returns with function names, codes and descriptions
        /// </summary>
        public List<Functionproperties> Getbuttonsdescriptions()
        {
            // Built fresh on each call, so the caller owns the list and changes to it do not
            // affect the Executer.
            List<Functionproperties> Returnvalue = new List<Functionproperties>();
            // An empty list from the Executer gives an empty result.
            List<UCCNC.Functionproperties> funcs = exec.Getbuttonsdescriptions();
            for (int i = 0; i < funcs.Count; i++)
                {
                    // A struct, so each entry is an independent copy of the three fields.
                    Functionproperties fp = new Functionproperties();
                    fp.functioncode = funcs[i].functioncode;
                    fp.functiondescription = funcs[i].functiondescription;
                    fp.functionname = funcs[i].functionname;
                    Returnvalue.Add(fp);
                }
            return Returnvalue;
        }

        /// <summary>
        /// Returns with LED names, codes and descriptions
        /// </summary>
        public List<Functionproperties> GetLEDsdescriptions()
        {
            // Same copy as Getbuttonsdescriptions, using the Executer's LED descriptions as the
            // source.
            List<Functionproperties> Returnvalue = new List<Functionproperties>();
            List<UCCNC.Functionproperties> funcs = exec.GetLEDsdescriptions();
            for (int i = 0; i < funcs.Count; i++)
            {
                Functionproperties fp = new Functionproperties();
                fp.functioncode = funcs[i].functioncode;
                fp.functiondescription = funcs[i].functiondescription;
                fp.functionname = funcs[i].functionname;
                Returnvalue.Add(fp);
            }
            return Returnvalue;
        }

        /// <summary>
        /// Set axis to jog on Speed in the given Dir
        /// </summary>
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        public int JogOnSpeed(int Axis, bool Dir, double Speed)
        {
            // Goes to UC100 directly rather than through exec and returns UC100's status
            // unchanged. The attribute only hides the method from completion lists.
            return UC100.JogOnSpeed(Axis, Dir, Speed);
        }

        /// <summary>
        /// Hidden from completion lists like JogOnSpeed; calls UC100 directly.
        /// </summary>
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        public int AddLinearMoveRel(int Axis, double Step, int StepCount, double Speed, bool Dir)
        {
            return UC100.AddLinearMoveRel(Axis, Step, StepCount, Speed, Dir);
        }

        /// <summary>
        /// Cancels MPG jog
        /// </summary>
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        public int MPGJogOff(int MPG)
        {
            // Returns UC100's status for the given MPG number.
            return UC100.MPGJogOff(MPG);
        }

        public String Getgcodefilename()
        {
            // The name comes straight from the Executer; no path handling is done here.
            return exec.Getgcodefilename();
        }

        /// <summary>
        /// Shows a plugin defined by plugin filename
        /// </summary>
        public int Showplugin(string pluginfilename)
        {
            // The plugin is named by file name; the int result comes from the Executer unchanged.
            return exec.Showplugin(pluginfilename);
        }

        /// <summary>
        /// Configures a plugin defined by plugin filename
        /// </summary>
        public int Configplugin(string pluginfilename)
        {
            // Like Showplugin, but relays to the Executer's Configplugin.
            return exec.Configplugin(pluginfilename);
        }

        /// <summary>
        /// Returns the current buffer of modbus registers as an ushort array
        /// </summary>
        /// <returns>ushort[] </returns>
        public ushort[] GetAllModbusArray()
        {
            // Whatever array the Executer returns is handed on as is.
            return exec.GetAllModbusArray();
        }

        public bool SetModbusregister(int Registernumber, ushort Value)
        {
            // The bool result from the Executer is passed through; no range check is done here.
            return exec.SetModbusregister(Registernumber, Value);
        }

        public bool SetModbusregisters(int Startregister, ushort[] Values)
        {
            // The register range is Startregister plus the length of Values.
            return exec.SetModbusregisters(Startregister, Values);
        }

        /// <param name="Value">Variable where the register value is returned</param>
        public bool GetModbusregister(int Registernumber, out ushort Value)
        {
            // Value is assigned by the Executer's out parameter and should be read only when the
            // call returns true.
            return exec.GetModbusregister(Registernumber, out Value);
        }

        public bool GetModbusregisters(int Startregister, int Registercount, out ushort[] Values)
        {
            // Registercount sets how many registers are asked for; Values comes from the
            // Executer's out parameter.
            return exec.GetModbusregisters(Startregister, Registercount, out Values);
        }

        /// <summary>
        /// Gets the selected profilename
        /// </summary>
        public string Getprofilename()
        {
            // Read from the main form's LS object rather than from the Executer itself.
            return exec.mainform.LS.Getprofilename();
        }
    }
}
