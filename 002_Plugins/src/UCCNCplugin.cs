using System;
using System.Diagnostics;
using System.Threading;
using System.Windows.Forms;
using Plugininterface;

namespace Plugins
{
    public class UCCNCplugin
    {
        public Entry UC;
        private PluginForm myform;

        private bool firstrun = true;
        public bool loopstop = false;
        public bool loopworking = false;
       
        
  
        Stopwatch sw = new Stopwatch();

        public long acttime = 0L;
        public long timemsec = 0L;
       
        
        

        public UCCNCplugin()
        {
            // Fixes number formatting on this thread to en-US, so the doubles in the labels use a
            // dot as the decimal separator.
            Thread.CurrentThread.CurrentUICulture = new System.Globalization.CultureInfo("en-US", false);
            Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("en-US", false);
        }

		/// <summary>
        /// This event is signaled when the plugin is loaded.
        /// Create your form and do your initialization here.
        /// </summary>
        public void Init_event(Entry UC)
		{
            this.UC = UC;
            // The form is built here but stays hidden until Startup_event or Showup_event shows
            // it.
            myform = new PluginForm(this);
        }


        /// <summary>
		/// Return your plugin's properties here.
        /// </summary>
        public Entry.Pluginproperties Getproperties_event(Entry.Pluginproperties Properties)
        {
            Properties.author = "ValbeFen Kft.";
            Properties.pluginname = "Debugger";
            Properties.pluginversion = "1.0001";
            return Properties;
        }

        /// <summary>
        /// This event is signaled when the plugin's settings are to be configured.
        /// </summary>
        public void Configure_event()
        {
            ConfigForm form = new ConfigForm(this);
            form.ShowDialog();
        }

        /// <summary>
		/// This event is signaled when the plugin is enabled.
		///</summary>
        public void Startup_event()
        {
          
          
            // Closing a form shown with Show disposes it, so enabling the plugin again creates a
            // new window instead of showing a dead one.
            if (myform.IsDisposed) 
                this.myform = new PluginForm(this);
            this.loopstop = false;
            this.myform.Show();
        }


        /// <summary>
		/// This event is signaled when the plugin's button is pressed.
		///</summary>
        public void Showup_event()
        {
           

            if (myform.IsDisposed)
                this.myform = new PluginForm(this);
            // Clears loopstop so Loop_event resumes refreshing the labels once the window is open.
            this.loopstop = false;
            this.myform.Show();
            this.myform.BringToFront();
        }

        
        /// <summary>
        /// The following event is signaled once per software loop.
        /// </summary>
        public void Loop_event()
        {
            // While loopstop is set, each host cycle returns at once and nothing is read from the
            // controller.
            if (this.loopstop)
                return;

            // loopworking goes back to false only inside the branch below, so it stays true on
            // cycles where the form is missing or disposed.
            loopworking = true;
            if(myform!=null && !myform.IsDisposed)
            {
                if(firstrun)
                {
                    firstrun = false;
                    
                }
               

                // Any exception from reading or labelling is swallowed, so that cycle keeps the
                // old label text and the host loop carries on.
                try
                {

                    if (myform != null)
                    {
                        double D1= 0, D2 = 0, D3 = 0, D4 = 0, D5 = 0, D6 = 0, D7 = 0, D8 = 0, D9 = 0, D10 = 0;
                        
                        UC.GetDebugData(ref D1, ref D2, ref D3, ref D4, ref D5, ref D6, ref D7, ref D8, ref D9, ref D10);

                        myform.label1.Text = "D1:" + D1;
                        myform.label2.Text = "D2:" + D2;
                        myform.label3.Text = "D3:" + D3;
                        myform.label4.Text = "D4:" + D4;
                        myform.label5.Text = "D5:" + D5;
                        myform.label6.Text = "D6:" + D6;
                        myform.label7.Text = "D7:" + D7;
                        myform.label8.Text = "D8:" + D8;
                        myform.label9.Text = "D9:" + D9;
                        myform.label10.Text = "D10:" + D10;

                    }
                }
                catch (Exception)
                {
                }
                this.loopworking = false;


            }

           
           
        }


        /// <summary>
        /// This event is signaled when the plugin is closed.
        /// Do all cleaning up here. Close your AddOn form.
        /// </summary>
        public void Shutdown_event()
        {
           
            // Exceptions from Close are ignored so shutdown always completes.
            try
            {
                myform.Close();
            }
            catch (Exception)
            {
            }
           
        }


        /// <summary>
        /// This event is signaled when an input assigned to the plugin is used.
        /// </summary>
        public void Buttonpress_event(int buttonnumber, bool onscreen)
        {
          
            if(onscreen)
            {
                if(buttonnumber==128)
                {

                }
            }
        }

    }

}
