/*
 * Hosts one laser-engraving window inside a plugin host that passes in an Entry object. Init_event
 * stores that Entry and builds the form from it, so it must run before Startup_event or
 * Showup_event, which otherwise dereference a null form. Those two show the form and rebuild it
 * whenever the user has closed it; Shutdown_event closes it.
 */
using System;
using System.Windows.Forms;
using Plugininterface;

namespace Plugins
{
    public class UCCNCplugin
    {

        private Entry UC;
        private Laserplugin.Form1 myform;
        /// <summary>
        /// Cleared on the first Loop_event call; nothing else here reads it.
        /// </summary>
        private bool firstrun = true;

        public UCCNCplugin()
        {
           
        }

        public void Init_event(Entry UC)
        {
            this.UC = UC;
            this.myform = new Laserplugin.Form1(this.UC);
        }

        public Entry.Pluginproperties Getproperties_event(Entry.Pluginproperties Properties)
        {
            Properties.author = "ValbeFen Kft.";
            Properties.pluginname = "Laserengrave";
            Properties.pluginversion = "1.0002";
            return Properties;
        }

        public void Startup_event()
        {
            // A closed form is disposed and cannot be shown again, so a new one is built from the
            // same Entry.
            if (this.myform.IsDisposed == true)
            {
                this.myform = new Laserplugin.Form1(this.UC);
            }
            this.myform.Show();
        }

        public void Showup_event()
        {
            if (this.myform.IsDisposed == true)
            {
                this.myform = new Laserplugin.Form1(this.UC);
            }
            this.myform.Show();
            // Raises the window when it is already open behind others.
            this.myform.BringToFront();
        }

        public void Shutdown_event()
        {
            try
            {
                // Any exception from closing is swallowed so the host's shutdown carries on.
                this.myform.Close();
            }
            catch(Exception)
            {
                
            }
        }

        public void Loop_event()
        {
        
            if (this.firstrun == true)
            {
               
                this.firstrun = false;
            }
        }

        public void Buttonpress_event(int buttonnumber, bool onscreen)
        {
           
            if (onscreen == true)
            {
               
                
            }
        }
     
    }
} 
