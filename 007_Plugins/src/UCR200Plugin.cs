/*
 * Connects a host plugin interface (Plugininterface.Entry) to the native UCR200.dll through
 * P/Invoke and drives the attached device through a DisplayData object held in LCD. Init_event
 * must run first: it stores the host entry, builds LCD, loads clamped settings from the host's
 * "UCR200" key section and creates the form. After that the host's repeated Loop_event calls run a
 * small state machine on LCD.USBState, which opens the device, watches its status and sends
 * display data, while Shutdown_event writes the settings back.
 */
using System;
using System.Runtime.InteropServices;
using System.Diagnostics;
using System.Threading;

using Plugininterface;
using System.Windows.Forms;
using System.Drawing;

namespace Plugins
{
    /// <summary>
    /// Static P/Invoke entry points into UCR200.dll, each returning an int status; within this file
    /// only UCR200Open and UCR200Close are called.
    /// </summary>
    public class UCR200Plugin
    {

        //*********************
        // UCR200.dll functions
        [DllImport("UCR200.dll")]
        public static extern int UCR200Settings(int LEDTime, int LCDTime, int LCDBrightness, int RFCh, int Region);

        [DllImport("UCR200.dll")]
        public static extern int UCR200Display(int Line, char[] Txt, int InvStart, int InvStop);

        [DllImport("UCR200.dll")]
        public static extern int UCR200Open();

        [DllImport("UCR200.dll")]
        public static extern int UCR200Close();

        /// <summary>
        /// The ref arguments are filled by the native call; the bool is marshalled by default as a
        /// 4-byte Win32 BOOL.
        /// </summary>
        [DllImport("UCR200.dll")]
        public static extern int UCR200Status(ref int Keyboard, ref int MPG, ref bool RFConnect, ref int RFSignal);

    }

    /// <summary>
    /// Holds the host entry, the LCD state object and the form; every other method dereferences UC,
    /// LCD or myform, so Init_event has to be called before any of them.
    /// </summary>
    public class UCCNCplugin
    {
        public Plugininterface.Entry UC;
        public DisplayData LCD;
        public PluginForm myform;
        /// <summary>
        /// True only while the body of Loop_event is running, including its exception handler.
        /// </summary>
        public bool loopworking = false;

        /// <summary>
        /// Makes the first Loop_event that is not stopped reset USBState and OpenCounter before the
        /// state machine runs.
        /// </summary>
        bool firstrun = true;

        /// <summary>
        /// Starts true so Loop_event returns at once until Init_event, Startup_event or
        /// Showup_event clears it; nothing in this class sets it back to true.
        /// </summary>
        public bool loopstop = true;
        public bool fr = true;

        /// <summary>
        /// Reported to the host as pluginversion by Getproperties_event.
        /// </summary>
        public string Ver = "Beta 1.3";

        public int Hiba = 0;

        private System.Diagnostics.Stopwatch sw = new System.Diagnostics.Stopwatch();

        public UCCNCplugin()
        {
            // The fixed en-US culture on this thread keeps '.' as the decimal separator, so a
            // SpeedMultiplier of 20.5 is written as "20.5" and parsed back the same way whatever
            // the system locale is.
            Thread.CurrentThread.CurrentUICulture = new System.Globalization.CultureInfo("en-US", false);
            Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("en-US", false);
        }
        public void Init_event(Plugininterface.Entry UC)
        {
            this.UC = UC;
            // LCD must exist and be initialised before LoadParam, which writes straight into its
            // fields.
            LCD = new DisplayData();
            LCD.InitializeComponent(this);
            LoadParam();
            myform = new PluginForm(this);
            loopstop = false;
            // Setting PLoad makes the first pass through state 1 resend the settings with
            // DisplaySetting.
            LCD.PLoad = true;
        }

        /// <summary>
        /// Fills in the properties object supplied by the host and returns that same object.
        /// </summary>
        public Plugininterface.Entry.Pluginproperties Getproperties_event(Plugininterface.Entry.Pluginproperties Properties)
        {
            Properties.author = "Example Controls Ltd.";
            Properties.pluginname = "UCR200 Plugin";
            Properties.pluginversion = Ver;

            return Properties;
        }

        public void Configure_event()
        {
            Showup_event();
        }

        public void Startup_event()
        {
            // A closed form is disposed, so a new one is created before it is shown.
            if (myform.IsDisposed)
            {
                myform = new PluginForm(this);
            }
            Thread.Sleep(20);
            loopstop = false;
            myform.Show();
            loopstop = false;        
        }

        public void Showup_event()
        {            
            if (myform.IsDisposed)
            {
                myform = new PluginForm(this);
            }
            loopstop = false;
            myform.Show();
            if (!myform.Visible)
            {
                myform.Visible = true;
            }
            myform.BringToFront();

            // Forces state 1 of Loop_event to call DisplaySetting again on its next pass.
            LCD.PLoad = true; 
        }

        public void Shutdown_event()
        {
            // Saving comes before closing the form, so an exception from Closeform, which is
            // swallowed below, cannot stop the settings from being written.
            SaveParam();
            try

            {
               myform.Closeform();
             }
            catch (Exception)
            {
            }
        }


        /// <summary>
        /// Runs one step per host call: a one-time reset, one state-machine step, a form refresh
        /// and the blink counter. Any exception is shown in the form's label4 instead of being
        /// passed to the host.
        /// </summary>
        public void Loop_event()
        {
            if (loopstop) return;
            loopworking = true;

            try
            {
                if (firstrun)
                {
                    firstrun = false;
                    LCD.USBState = 0;
                    LCD.OpenCounter = 0;

                    
                }

                // State 0 counts calls from a reset: call 10 runs DisplaySetting, call 12 opens
                // the device and from call 14 the status is checked. A false status moves to state
                // 1 and a true status restarts the count from 0.
                switch (LCD.USBState)
                {
                    case 0:
                        {
                            LCD.OpenCounter++;
                            if (LCD.OpenCounter == 10) LCD.DisplaySetting();
                            else if (LCD.OpenCounter == 12)
                            {
                                int Result = UCR200Plugin.UCR200Open();
                                // A nonzero result counts as a failed open: the code is kept in
                                // Temp1, the device is closed and the count restarts, so the next
                                // attempt comes 12 calls later.
                                if (Result != 0)
                                {
                                    LCD.Temp1 = Result;
                                    UCR200Plugin.UCR200Close();
                                    LCD.USBState = 0;
                                    LCD.OpenCounter = 0;
                                }
                            }
                            else if (LCD.OpenCounter >= 14)
                            {
                                if (LCD.GetDisplayStatus())
                                {
                                    LCD.USBState = 0;
                                    LCD.OpenCounter = 0;
                                    break;
                                }else
                                {
                                    LCD.USBState = 1;
                                    LCD.OpenCounter = 0;
                                    break;
                                }
                            }
                            break;
                        }
                    case 1: //display olvasás
                        {
                           

                            if (LCD.PLoad)
                            {
                                LCD.DisplaySetting();
                                LCD.PLoad = false;
                            }


                            // A true status drops back to state 0 to reconnect; otherwise
                            // SendDisplayData runs, and a true result from it also drops back to
                            // state 0.
                            if (LCD.GetDisplayStatus())
                            {
                                LCD.USBState = 0;
                                LCD.OpenCounter = 0;

                            }else
                            {
                                if (LCD.SendDisplayData())
                                {
                                    LCD.OpenCounter = 0;
                                    LCD.USBState = 0;
                                }
                            }
                            break;
                        }

                    case 2:
                        {
                            break;
                        }
                    case 3:
                        {
                            break;
                        }
                }

                // The form is refreshed on every call, whatever the state is.
                if (myform != null)
                    if (!myform.IsDisposed)
                        myform.PluginformUpdate();

                // The counter goes 1..5 without a change and resets on the sixth call, so Villogas
                // flips once every 6 calls.
                LCD.VillogasCounter++;
                if (LCD.VillogasCounter > 5)
                {
                    LCD.VillogasCounter = 0;
                    LCD.Villogas = !LCD.Villogas;
                }

            }
            catch (Exception ex)
            {
                if (myform != null)
                    if (!myform.IsDisposed)
                        myform.label4.Text = ex.Message;
            }

            loopworking = false;
        }

        public void Buttonpress_event(int buttonnumber, bool onscreen)
        {
            // For the first set of button numbers KeyTime is set to 3 and MPGsumma is cleared; for
            // the second set only MPGsumma is cleared.
            if (buttonnumber == 226 || buttonnumber == 227 || buttonnumber == 228 || buttonnumber == 220 || buttonnumber == 221 || buttonnumber == 222 || buttonnumber == 223 || buttonnumber == 224 || buttonnumber == 225 || buttonnumber == 159 || buttonnumber == 160 || buttonnumber == 167 || buttonnumber == 168)
            {
                LCD.KeyTime = 3;
                LCD.MPGsumma = 0;
            }


            if (buttonnumber == 100 || buttonnumber == 101 || buttonnumber == 102 || buttonnumber == 103 || buttonnumber == 104 || buttonnumber == 105)
                LCD.MPGsumma = 0;
        }

        /// <summary>
        /// Each key falls back to its default string when it is absent. A stored value that is not
        /// numeric makes Convert throw, and the exception passes up to Init_event.
        /// </summary>
        public void LoadParam()
        {
            string str;

            str = UC.Readkey("UCR200", "BackgroundTime", "1");
            LCD.LEDido = Convert.ToInt32(str);

            str = UC.Readkey("UCR200", "PowerTime", "1");
            LCD.LCDido = Convert.ToInt32(str);

            str = UC.Readkey("UCR200", "BackgroundBrightness", "10");
            LCD.LEDfeny = Convert.ToInt32(str);

            str = UC.Readkey("UCR200", "NumberOfDecimalPlace", "2");
            LCD.Tizedes = Convert.ToInt32(str);

            str = UC.Readkey("UCR200", "RFChannel", "0");
            LCD.RFCH = Convert.ToInt32(str);

            str = UC.Readkey("UCR200", "Region", "0");
            LCD.Region = Convert.ToInt32(str);

            str = UC.Readkey("UCR200", "Filter", "5");
            LCD.MPGFilter = Convert.ToInt32(str);

            str = UC.Readkey("UCR200", "SpeedMultiplier", "20");
            LCD.MPGSpeedMultiplier = Convert.ToDouble(str);





            // Out-of-range stored values are clamped instead of rejected: times 0..23, brightness
            // 0..10, decimals 0..4, channel 0..3, region 0..1, filter 0..25 and multiplier
            // 0.001..10000, so a stored "30" loads as 23.
            if (LCD.LEDido < 0)
                LCD.LEDido = 0;
            if (LCD.LEDido > 23)
                LCD.LEDido = 23;
            if (LCD.LCDido < 0)
                LCD.LCDido = 0;
            if (LCD.LCDido > 23)
                LCD.LCDido = 23;
            if (LCD.LEDfeny < 0)
                LCD.LEDfeny = 0;
            if (LCD.LEDfeny > 10)
                LCD.LEDfeny = 10;
            if (LCD.Tizedes < 0)
                LCD.Tizedes = 0;
            if (LCD.Tizedes > 4)
                LCD.Tizedes = 4;
            if (LCD.RFCH < 0)
                LCD.RFCH = 0;
            if (LCD.RFCH > 3)
                LCD.RFCH = 3;
            if (LCD.Region < 0)
                LCD.Region = 0;
            if (LCD.Region > 1)
                LCD.Region = 1;
            if (LCD.MPGFilter < 0)
                LCD.MPGFilter = 0;
            if (LCD.MPGFilter > 25)
                LCD.MPGFilter = 25;
            if (LCD.MPGSpeedMultiplier < 0.001)
                LCD.MPGSpeedMultiplier = 0.001;
            if (LCD.MPGSpeedMultiplier > 10000)
                LCD.MPGSpeedMultiplier = 10000;


        }

        /// <summary>
        /// Writes the current LCD values back under the same eight keys LoadParam reads, so a save
        /// followed by a load restores them unchanged.
        /// </summary>
        public void SaveParam()
        {
            string str;

            str = LCD.LEDido.ToString();
            UC.Writekey("UCR200", "BackgroundTime", str);

            str = LCD.LCDido.ToString();
            UC.Writekey("UCR200", "PowerTime", str);

            str = LCD.LEDfeny.ToString();
            UC.Writekey("UCR200", "BackgroundBrightness", str);

            str = LCD.Tizedes.ToString();
            UC.Writekey("UCR200", "NumberOfDecimalPlace", str);

            str = LCD.RFCH.ToString();
            UC.Writekey("UCR200", "RFChannel", str);

            str = LCD.Region.ToString();
            UC.Writekey("UCR200", "Region", str);

            str = LCD.MPGFilter.ToString();
            UC.Writekey("UCR200", "Filter", str);

            str = LCD.MPGSpeedMultiplier.ToString();
            UC.Writekey("UCR200", "SpeedMultiplier", str);

        }

    }
}
