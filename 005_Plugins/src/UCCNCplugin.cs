/*
 * Remembers where the machine came to rest after an on-screen stop, and drives back there when the
 * next cycle starts. The host calls the public *_event methods: startup and show-up rebuild the
 * PluginForm if it was disposed, and the loop updates a status label. A stop press during
 * button-driven motion starts Stopthread in the background. Stopthread waits for motion to end,
 * saves X, Y, Z and A into Lastposition and lifts Z to the plunge value in machine coordinates.
 * Cyclethreadstart_event consumes that position, while cycle finish and several button numbers
 * clear it.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Plugininterface;
using System.Threading;
using System.Diagnostics;
using System.Globalization;

namespace Plugins
{
    public class UCCNCplugin
    {
        /// <summary>
        /// Set by Init_event, which also creates the form; the other events use both, so Init_event
        /// has to run first.
        /// </summary>
        public Entry UC;
        PluginForm myform;
        /// <summary>
        /// Makes Stopthread single-entry: it is tested and set under a lock and cleared when the
        /// sequence ends.
        /// </summary>
        private bool stopping = false;
        private bool firstrun = true;
        public bool loopstop = false;
        public bool loopworking = false;
        /// <summary>
        /// Set while Stopthread or Cyclethreadstart_event issues its moves; Stopthread exits at
        /// once while it is true.
        /// </summary>
        private bool movingtotop = false;
        private Stopwatch sw = new Stopwatch();
        public long acttime = 0;
        public long timemsec = 0;

        /// <summary>
        /// waslastpos marks whether X, Y, Z and A hold a saved stop position that
        /// Cyclethreadstart_event can return to.
        /// </summary>
        public lastpos Lastposition;

        public struct lastpos
        {
            public double X;
            public double Y;
            public double Z;
            public double A;
            public bool waslastpos;
        }


        public UCCNCplugin()
        {
            Thread.CurrentThread.CurrentUICulture = new CultureInfo("en-US", false);
            Thread.CurrentThread.CurrentCulture = new CultureInfo("en-US", false);

            Lastposition.waslastpos = false;
        }

        public void Init_event(Entry UC)
        {
            this.UC = UC;
            myform = new PluginForm(this);

        }

        public Entry.Pluginproperties Getproperties_event(Entry.Pluginproperties Properties)
        {
            Properties.author = "Sample Machines Ltd.";
            Properties.pluginname = "3D printer";
            Properties.pluginversion = "1.0001";
            return Properties;
        }

        public void Configure_event()
        {
            ConfigForm form = new ConfigForm(this);
            form.ShowDialog();
        }

        public void Startup_event()
        {
            Thread.CurrentThread.CurrentUICulture = new CultureInfo("en-US", false);
            Thread.CurrentThread.CurrentCulture = new CultureInfo("en-US", false);

            // Closing a non-modal form disposes it, so a fresh one is built before it is shown.
            if (myform.IsDisposed)
            {
                myform = new PluginForm(this);
            }

            loopstop = false;
            // Passes "-2" as the default. Text that doesn't parse as a double leaves the textbox
            // as it is, and the round trip normalises text, e.g. "-2.50" becomes "-2.5".
            string settingstring = UC.Readkey("Printer3Dplugin", "Zplunge","-2");

            try
            {
                myform.ZplungeTextbox.Text = Convert.ToString(Convert.ToDouble(settingstring));

            }
            catch (Exception)
            {

            }

            myform.Show();
        }

        public void Showup_event()
        {
            if (myform.IsDisposed)
            {
                myform = new PluginForm(this);
            }

            loopstop = false;
            myform.Show();
            myform.BringToFront();
        }

        public void Shutdown_event()
        {
            try
            {
                myform.Close();
            }
            catch (Exception) { }
        }

        public void Loop_event()
        {
            if (loopstop) return;
            loopworking = true;

            if (myform == null || myform.IsDisposed)
            {
                return;
            }

            if(firstrun)
            {
                firstrun = false;
            }

            try
            {
                if(myform != null)
                {
                    if (UC.GetLED(58))
                    {
                        myform.label9.ForeColor = Color.DarkGreen;
                        myform.label9.Text = "Plugin is working!";
                    }
                    else
                    {
                        myform.label9.ForeColor = Color.Red;
                        myform.label9.Text = "Home the Z-axis for this plugin to work!";
                    }
                }


            }catch(Exception)
            {

            }
            loopworking = false;
        }

        /// <summary>
        /// Nothing happens unless LED 58 is on. Buttons 144 and 127 clear the saved position
        /// whatever their source, and 127 also presses button 103; 169 and 130 count only when
        /// pressed on screen.
        /// </summary>
        public void Buttonpress_event(int buttonnumber, bool onscreen)
        {
            if (UC.GetLED(58))
            {
                if(buttonnumber == 144)
                {
                    Lastposition.waslastpos = false;
                    myform.label1.Text = "X:-";
                    myform.label2.Text = "Y:-";
                    myform.label3.Text = "Z:-";
                    myform.label4.Text = "A:-";
                }

                if(buttonnumber == 127) //reset
                {
                    Lastposition.waslastpos = false;
                    myform.label1.Text = "X:-";
                    myform.label2.Text = "Y:-";
                    myform.label3.Text = "Z:-";
                    myform.label4.Text = "A:-";
                    UC.Callbutton(103); //Simulate press on emergency stop
                }

            if(onscreen)
                {
                    if (buttonnumber == 169) //cycle stop
                    {
                        Lastposition.waslastpos = false;
                        myform.label1.Text = "X:-";
                        myform.label2.Text = "Y:-";
                        myform.label3.Text = "Z:-";
                        myform.label4.Text = "A:-";
                    }

                    if (buttonnumber == 130) //stop button
                    {
                        // The stop sequence runs on a background thread because it polls and
                        // sleeps until motion ends, which would otherwise hold up this event.
                        bool movingbybuttons = (UC.GetLED(54) || UC.GetLED(55));

                        if(movingbybuttons)
                        {
                            Thread thread = new Thread(new ThreadStart(Stopthread));
                            thread.IsBackground = true;
                            thread.Start();
                        }
                    }
                }
            }
        }

        private void Stopthread()
        {
            // With en-US set here, the Z value is joined into the G-code with a dot decimal
            // separator, e.g. -2.5 gives "G53 G0 Z-2.5".
            Thread.CurrentThread.CurrentUICulture = new CultureInfo("en-US", false);
            Thread.CurrentThread.CurrentCulture = new CultureInfo("en-US", false);

            // A second stop press while a sequence is running starts another thread, and these
            // checks send it straight back.
            if (movingtotop) return;

            lock (this)
            {
                if (stopping) return;
                stopping = true;
            }

            // Positions are read only after LED 54 clears, motion stops and a further 200 ms pass,
            // so they reflect where the axes settled.
            while (UC.GetLED(54)) //Wait until external movement stops
            {
                Thread.Sleep(10);
            }

            while (UC.IsMoving())
            {
                Thread.Sleep(10);
            }

            Thread.Sleep(200);

            Lastposition.waslastpos = true;
            Lastposition.X = UC.GetXpos();
            Lastposition.Y = UC.GetYpos();
            Lastposition.Z = UC.GetZpos();
            Lastposition.A = UC.GetApos();

            // The form's controls are set on the GUI thread. A closed form is left as it is.
            try
            {
                myform.Invoke((MethodInvoker)delegate
                {
                    // Rounded to 6 places for display only, e.g. 12.34567891 shows as X:12.345679;
                    // the saved value keeps full precision.
                    myform.label1.Text = "X:" + Math.Round(Lastposition.X,6);
                    myform.label2.Text = "Y:" + Math.Round(Lastposition.Y, 6);
                    myform.label3.Text = "Z:" + Math.Round(Lastposition.Z, 6);
                    myform.label4.Text = "A:" + Math.Round(Lastposition.A, 6);

                    myform.pictureBox1.BackColor = Color.Red;
                });
            }
            catch (Exception) { }
            movingtotop = true;

            double Zplungeval = -2;
            try
            {
                Zplungeval = Convert.ToDouble(myform.ZplungeTextbox.Text);
            }
            catch (Exception)
            {
                Zplungeval = -2;
            }

              UC.Codesync("G53 G0 Z"+Zplungeval);
              Thread.Sleep(100);
              try
              {
                  myform.Invoke((MethodInvoker)delegate { myform.pictureBox1.BackColor = Color.Black; });
              }
              catch (Exception) { }
            // Cleared last so that a later stop press can run the sequence again.
            movingtotop = false;
      
            stopping = false;

        }

        /// <summary>
        /// Only acts when LED 58 is on. With a saved position it writes A into the DRO instead of
        /// moving that axis, then moves X and Y together and Z after them, e.g. X=10, Y=20, Z=-1
        /// sends "G0 X10 Y20" then "G0 Z-1". Without a saved position it presses button 103.
        /// </summary>
        public void Cyclethreadstart_event()
        {
            if (UC.GetLED(58))
            {
                if (Lastposition.waslastpos)
                {
                    UC.ChangeaxisDROvalue(3, Convert.ToString(Lastposition.A));


                    myform.pictureBox2.BackColor = Color.Red;
                    movingtotop = true;
                    Thread.Sleep(150);
                    UC.Codesync("G0 X" + Lastposition.X + " Y" + Lastposition.Y);
                    UC.Codesync("G0 Z" + Lastposition.Z);
    
                    Thread.Sleep(100);
                    movingtotop = false;
                    myform.pictureBox2.BackColor = Color.Black;

                }
                else
                {
                    UC.Callbutton(103);//emergency stop
                }
            }
         }

        /// <summary>
        /// Dropping the position here means a cycle started without a new stop falls into the
        /// button 103 branch of Cyclethreadstart_event.
        /// </summary>
        public void Cyclethreadfinish_event()
        {
            if (UC.GetLED(58))
            {
                Lastposition.waslastpos = false;
                myform.label1.Text = "X:-";
                myform.label2.Text = "Y:-";
                myform.label3.Text = "Z:-";
                myform.label4.Text = "A:-";
            }
        }
    }
}
