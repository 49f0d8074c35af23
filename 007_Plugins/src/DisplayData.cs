/*
 * Fills a four-row text display from LED, field and position readings taken through UC, and turns
 * the display unit's key bits and encoder counts into button calls and jog moves.
 * InitializeComponent must run first, because it sets UC and blanks DD. SendDisplayData refills DD
 * through AdatKonvertDD and then passes each row to UCR200Plugin. AdatKonvertDD has AxisCoord
 * write each row's axis text into the shared ADS buffer before that buffer is copied into DD.
 * GetDisplayStatus reads keys, encoder count and RF state, then runs KeyEvent before MPGkezeles,
 * so a key handled in that call changes MPGseb, FroSro or the jog axis before the count is
 * applied. MPGmode, FroSro, TGkomp2 and EncJogAxis are set by keys and read back by the next
 * display fill, and AdatKonvertDD resets MPGmode from the jog LEDs on each fill unless it is 4.
 */
using System;
using System.Windows.Forms;
using Plugininterface;
using System.Threading;
using System.Globalization;

namespace Plugins
{
    public class DisplayData
    {
        /// <summary>
        /// Set only in InitializeComponent. Every other method calls through it, so none of them
        /// may run before InitializeComponent.
        /// </summary>
        private Plugininterface.Entry UC;

        /// <summary>
        /// KeyKod holds the key bits from the latest status read, one bit per KeyB entry. KeyKodL
        /// holds the bits that KeyCheckDown has already reported as pressed, which is how a held
        /// key is reported only once.
        /// </summary>
        public int OpenCounter;
        public int Sor;
        public byte[] Sorszam;
        public int KeyKod, KeyKodL;
        /// <summary>
        /// Signed encoder count from the latest status read. In modes 2 and 3, MPGkezeles replaces
        /// it with a whole number of axis steps, and the FroSro buttons then use that value.
        /// </summary>
        public int MPG;

        /// <summary>
        /// Four rows of 24 characters. Columns 0 to 21 are sent as row text, and columns 22 and 23
        /// are sent as two separate character codes.
        /// </summary>
        public char[,] DD = new char[4, 25];    //Display data
        public char[] DDI = new char[4];
        private int[] TG = new int[10];         //Axis Ampping
        private char[] Txt = new char[30];
        /// <summary>
        /// Scratch row of 24 used characters, rebuilt for each row. Columns 0 to 9 hold the axis
        /// text from AxisCoord and columns 11 to 21 hold the 11-character status text.
        /// </summary>
        private char[] ADS = new char[30];
        private char[] Sz = new char[20];
        /// <summary>
        /// Each entry is exactly 11 characters, so Array.Copy of 11 characters into ADS at column
        /// 11 never reads past the string. Stat is indexed by State, MPGStat by MPGmode minus 1,
        /// and SpStat by 0 or 1.
        /// </summary>
        private string[] Stat = { "  STOP     ","  RUN      "," PAUSE     "," RESET     " };
        private string[] MPGStat = { " Continous ","Single Step","Multi Step ","Emulation  " };
        private string[] SpStat = { "Spindle Off", "Spindle On " };
        /// <summary>
        /// Bit mask per key index 0 to 8, used by KeyCheckDown. For example, key 5 tests bit 0x020.
        /// </summary>
        int[] KeyB = { 0x001, 0x002, 0x004,
                             0x008, 0x010, 0x020,
                             0x040, 0x080, 0x100 };

        /// <summary>
        /// Countdown for mode 2 in MPGkezeles. A move is queued only when it has reached 0, and it
        /// is set back to 9 whenever a nonzero step count appears.
        /// </summary>
        private int MPGTimeCount;

        

        public bool PLoad;
        /// <summary>
        /// Index into Stat: 0 STOP, 1 RUN, 2 PAUSE, 3 RESET. It is set both from LEDs in
        /// AdatKonvertDD and from keys in KeyEvent.
        /// </summary>
        public int State;
        /// <summary>
        /// 0 means no jog. 1 to 3 follow GetJogMode and select the MPGkezeles branch. 4 is kept
        /// against the LED refresh and shows "THC" and "Emulation".
        /// </summary>
        public int MPGmode;
        public int USBRXerror;
        public int USBTXerror;
        public int RXerror;
        public int TXerror;
        public int RFRXerror;
        public int RFTXerror;
        public bool RFconnect;
        private bool RFconnectL;
        public int LEDido;
        public int LCDido;
        public int LEDfeny;
        /// <summary>
        /// Number of decimals (0 to 4) that AxisCoord prints. Any other value leaves the axis
        /// columns blank.
        /// </summary>
        public int Tizedes;
        public int MPGseb;
        public int RFant;
        public int RFCH;
        public int Region;
        public int USBState;
        public bool Villogas;
        public int VillogasCounter;
        /// <summary>
        /// TGnum counts the valid entries in TG. TGkomp is the row offset into TG for the current
        /// fill, and TGkomp2 is the offset chosen by the axis-shift key in mode 0. FroSro is 0, 1
        /// (row 1 shows FRO and the encoder drives it) or 2 (row 2 shows SRO and the encoder drives
        /// it).
        /// </summary>
        private int TGnum, TGkomp2, TGkomp, FroSro;
        /// <summary>
        /// Consecutive status reads with no RF link. It is cleared on any read that reports a link.
        /// </summary>
        private int RFconnectCount;
        public double Temp1;
public int Temp2;
        bool THCEmulation;
        private int LEncJogAxis;
        public int EncJogAxis;
        public int KeyTime;
        /// <summary>
        /// Ring of recent encoder counts for the mode 1 average. MPGFilterCount wraps once it
        /// passes 25, so only slots 0 to 25 are written.
        /// </summary>
        int[] MPGStepCount = new int[28];
        int MPGFilterCount;
        /// <summary>
        /// Number of ring slots averaged in mode 1. A value of 0 or 1 uses slot 0 alone.
        /// </summary>
        public int MPGFilter;
        int Summa;
        double MPGVel;
        double JogVelMax;
/// <summary>
/// Scales the averaged encoder count into a jog speed before the MPG speed percentage is applied.
/// </summary>
public double MPGSpeedMultiplier=5;
/// <summary>
/// Running distance in modes 2 and 3 not yet turned into whole axis steps. The remainder carries
/// over to the next call.
/// </summary>
public double MPGsumma;

        /// <summary>
        /// Stores the UC reference from the plugin, blanks columns 0 to 23 of all four DD rows, and
        /// sets the defaults, including 2 decimals and LEDfeny 10.
        /// </summary>
        public void InitializeComponent(UCCNCplugin Pluginmain)
        {
            UC = Pluginmain.UC; //Set the methods/properties
            int i;

            for (i = 0; i < 24; i++)
            {
                DD[0, i] = ' ';
                DD[1, i] = ' ';
                DD[2, i] = ' ';
                DD[3, i] = ' ';
            }
            DDI[0] = ' '; DDI[1] = ' '; DDI[2] = ' '; DDI[3] = ' ';


            Sorszam = new byte[6];
            KeyKod = 0;
            MPG = 0;
            MPGTimeCount = 0;
            PLoad = false;
            State = 0;
            MPGmode = 0;
            RXerror = 0;USBRXerror = 0; USBTXerror = 0;
            TXerror = 0;
            RFconnect = false;
            RFRXerror = 0;
            RFTXerror = 0;
            LEDido = 1;
            LCDido = 1;
            LEDfeny = 10;
            Tizedes = 2;
            MPGseb = 0;
            RFant = 0;
            RFCH = 0;
            USBState = 0;

        }

        /// <summary>
        /// Recomputes State, the axis list TG and the row offset, then builds rows 0 to 3. Each row
        /// is an axis value from AxisCoord plus a status text chosen by MPGmode and LEDs 54 and 25,
        /// and columns 22 and 23 hold the indicator codes.
        /// </summary>
        public void AdatKonvertDD()         //Display data for main powerok
        {
            // With en-US culture, the "{0:f2}" formats in AxisCoord always use '.' as the decimal
            // separator.
            Thread.CurrentThread.CurrentUICulture = new CultureInfo("en-US", false);     //fix0.0.1
            Thread.CurrentThread.CurrentCulture = new CultureInfo("en-US", false);     //fix0.0.1

            // The checks run in order and each later match overrides the earlier ones, so LED 217
            // (State 2) wins over LED 54 (State 1), which wins over LED 25 (State 3). If no
            // condition matches, State keeps its previous value, including one set by a key.
            if (UC.GetLED(54)==false && UC.GetLED(18)==true &&UC.GetLED(25)==false)
            {
                if (State != 0){State = 0;}
            }

            if (UC.GetLED(25) == true && State != 3) { State = 3; }

            if (UC.GetLED(54) == true && State != 1) { State = 1; }

            if (UC.GetLED(217) == true && State != 2) { State = 2; }

            // TG gets the 1-based numbers of enabled, non-slave axes, packed from slot 0, with 0
            // for unused slots. For example, if axes 0 to 3 are enabled and axis 3 is a slave, TG
            // is {1,2,3,0,0,0} and TGnum is 3.
            TGnum = 0; TG[0] = 0; TG[1] = 0; TG[2] = 0; TG[3] = 0; TG[4] = 0; TG[5] = 0;
            for (int i = 0; i < 6; i++)
            {
                // Checkbox 1 + i*9 is read as the enable flag of axis i, so axis 0 uses checkbox 1
                // and axis 2 uses checkbox 19.
                if (UC.Getcheckboxstate(true, 1 + (i * 9)) == true)
                {
                    if (CheckSlave(i) == false)
                    {
                        TG[TGnum] = i + 1;
                        TGnum++;
                    }
                }
            }

            // EncJogAxis is taken from the LEDs again here, so a value stepped by the axis-shift
            // key only lasts until SetEncJogAxis changes the LEDs.
            EncJogAxis = GetEncJogAxis();
            int Mode = GetJogMode();
            // MPGmode follows the jog-mode LEDs on every fill, except mode 4, which only the mode
            // key can leave.
            if (Mode < 1 && MPGmode != 4) { MPGmode = 0; }
            if (Mode >= 1 && MPGmode != 4) { MPGmode = Mode; }
            // Rows show TG[TGkomp] to TG[TGkomp+3]. In mode 0 the offset comes from the axis-shift
            // key. In jog modes it moves down so that the jog axis is visible. For example, with
            // TG {1,2,3,4,5,6} and EncJogAxis 4, TG[4] is 5, so TGkomp is 1 and rows show axes 2
            // to 5.
            TGkomp = 0;
            if (MPGmode == 0) { TGkomp = TGkomp2; }
            else
            {
                if (TG[4] == (EncJogAxis + 1)) { TGkomp = 1; }
                if (TG[5] == (EncJogAxis + 1)) { TGkomp = 2; }
            }

            // An entry of 0 makes AxisCoord leave columns 0 to 23 blank.
            AxisCoord(TG[0 + TGkomp]);

            // The normal status text is shown in mode 0, and while LED 54 or LED 25 is lit.
            // Otherwise, or in mode 4, the rows show jog information.
            if (MPGmode != 4 && (MPGmode == 0 || UC.GetLED(54) == true || UC.GetLED(25) == true))
            {
                char[] Stat2 = new char[15];
                Stat2 = Stat[State].ToCharArray();
                Array.Copy(Stat2, 0, ADS, 11, 11);
            }
            else
            {
                char[] Stat2 = new char[15];
                string T = "  MPG      ";
                if (MPGmode == 4) { T = "  THC      "; }
                Stat2 = T.ToCharArray();
                Array.Copy(Stat2, 0, ADS, 11, 11);
            }

            // Copies all 24 columns. Columns 22 and 23 are overwritten right after with indicator
            // codes.
            for (int i = 0; i < 24; i++) { DD[0, i] = ADS[i]; }

        

            // Codes 0 and 10 mark the row whose axis is the jog axis, only in jog modes 1 to 3
            // with LEDs 54 and 25 both off. Otherwise both columns get code 23.
            if (MPGmode != 4 && EncJogAxis == (TG[TGkomp] - 1) && (Mode == 1 || Mode == 2 || Mode == 3) && UC.GetLED(54) == false && UC.GetLED(25) == false)
            {
                DD[0, 22] = (char)0;
                DD[0, 23] = (char)10;
            }
            else
            {
                DD[0, 22] = (char)23;
                DD[0, 23] = (char)23;
            }
            // While LED 25 is lit, this overrides the previous choice and alternates with Villogas
            // between codes 11,17 and 23,23.
            if (UC.GetLED(25))
            {
                if (Villogas)
                {
                    DD[0, 22] = (char)11;      //pause
                    DD[0,23] = (char)17;
                }
                else
                {
                    DD[0, 22] = (char)23;      //pause
                    DD[0, 23] = (char)23;
                }

            }

            // Row 1 shows the feed value (field 867), or the FRO value (field 232) when FroSro is
            // 1. In jog view it shows the MPGStat text.
            AxisCoord(TG[1 + TGkomp]);
            if (MPGmode != 4 && (MPGmode == 0 || UC.GetLED(54) == true || UC.GetLED(25) == true))
            {
                char[] FRO = new char[15];
                string FROs = "";
                if (FroSro != 1)
                {
                    FROs = " F: " + UC.Getfield(true, 867).ToString();
                }
                else
                {
                    FROs = " FRO: " + UC.Getfield(true, 232).ToString();
                }

                FRO = FROs.ToCharArray();
                int L = FRO.Length;
                // Field 867 text loses its last two characters when longer than 6. For example, "
                // F: 1500.0" (10 characters) is cut to " F: 1500". Any text is then limited to 11
                // characters.
                if (FroSro != 1 && L > 6) { L = L - 2; }
                if (L > 11) L = 11;
                for (int i = 0; i < L; i++) { ADS[11 + i] = FRO[i]; }
            }
            else
            {

                // This branch is reached only with MPGmode 1 to 4, so the index stays 0 to 3, and
                // mode 4 shows "Emulation  ".
                for (int i = 0; i < 11; i++) { ADS[11 + i] = MPGStat[MPGmode - 1][i]; }

            }
            for (int i = 0; i < 24; i++) { DD[1, i] = ADS[i]; }
            {
                // Codes 11,21 mark the row driven by the encoder when FroSro is 1. The jog-axis
                // mark takes priority over it.
                if (MPGmode != 4 && EncJogAxis == (TG[1 + TGkomp] - 1) && (Mode == 1 || Mode == 2 || Mode == 3) && UC.GetLED(54) == false && UC.GetLED(25) == false)
                {
                    DD[1,22] = (char)0;
                    DD[1,23] = (char)10;
                }
                else
                {
                    if (FroSro == 1)
                    {
                        DD[1, 22] = (char)11;
                        DD[1,23] = (char)21;
                    }
                    else
                    {
                        DD[1, 22] = (char)23;
                        DD[1, 23] = (char)23;
                    }
                }
            }

            // Row 2 mirrors row 1: spindle value from field 869, or SRO from field 233 when FroSro
            // is 2. In jog view it shows the speed setting.
            AxisCoord(TG[2 + TGkomp]);

            if (MPGmode != 4 && (MPGmode == 0 || UC.GetLED(54) == true || UC.GetLED(25) == true))
            {
                char[] SRO = new char[15];
                string SROs = "";
                if (FroSro != 2)
                {
                    SROs = " S: " + UC.Getfield(true, 869).ToString();
                }
                else
                {
                    SROs = " SRO: " + UC.Getfield(true, 233).ToString();
                }

                SRO = SROs.ToCharArray();
                int L = SRO.Length;
                // The same two-character cut as row 1 applies to field 869 text.
                if (FroSro != 2 && L > 6) { L = L - 2; }
                if (L > 11) L = 11;
                for (int i = 0; i < L; i++) { ADS[11 + i] = SRO[i]; }
            }
            else
            {
                // The speed text matches GetMPGSpeed for MPGseb 0 to 2. With MPGseb 3 it shows
                // field 913 with a '%' sign. In mode 4 the 12 spaces stay and are cut to 11.
                char[] FRO = new char[15];
                string FROs = "            ";
                if (MPGseb == 0 && MPGmode < 4) { FROs = "Speed: 100%"; }
                if (MPGseb == 1 && MPGmode < 4) { FROs = "Speed: 10% "; }
                if (MPGseb == 2 && MPGmode < 4) { FROs = "Speed:  1% "; }
                // Any text is limited to 11 characters after this. For example, "Jog F: 100%" is
                // exactly 11, and a longer field text loses its end.
                if (MPGseb == 3 && MPGmode < 4) { FROs = "Jog F: " + UC.Getfield(false, 913).ToString() + "%"; }      //Cont jog speed
                FRO = FROs.ToCharArray();
                int L = FRO.Length;
                if (L > 11) L = 11;
                for (int i = 0; i < L; i++) { ADS[11 + i] = FRO[i]; }
            }
            for (int i = 0; i < 24; i++) { DD[2, i] = ADS[i]; }
            {
                if (MPGmode != 4 && EncJogAxis == (TG[2 + TGkomp] - 1) && (Mode == 1 || Mode == 2 || Mode == 3) && UC.GetLED(54) == false && UC.GetLED(25) == false)
                {
                    DD[2, 22] = (char)0;
                    DD[2, 23] = (char)10;
                }
                else
                {
                    if (FroSro == 2)
                    {
                        DD[2, 22] = (char)11;
                        DD[2,23] = (char)21;
                    }
                    else
                    {
                        DD[2, 22] = (char)23;
                        DD[2, 23] = (char)23;
                    }
                }
            }

            // Row 3 shows the spindle state, or the step size in jog view.
            AxisCoord(TG[3 + TGkomp]);
            if (MPGmode != 4 && (MPGmode == 0 || UC.GetLED(54) == true || UC.GetLED(25) == true))
            {
                char[] Stat2 = new char[15];
                int SpLS = 0;
                // SpStat[1] is chosen when either LED 50 or LED 51 is lit.
                if (UC.GetLED(50) == true || UC.GetLED(51) == true) SpLS = 1;
                Stat2 = SpStat[SpLS].ToCharArray();
                Array.Copy(Stat2, 0, ADS, 11, 11);
            }
            else
            {
                char[] Stat2 = new char[15];
                string STP = "            ";
                // These match GetMPGStep. The 12-character strings are cut to 11, which drops the
                // trailing space. In mode 1 the row stays blank, because only MPGmode above 1 sets
                // a text.
                if (UC.GetLED(148) == true && MPGmode > 1) { STP = "Step: 0.001 "; }
                if (UC.GetLED(149) == true && MPGmode > 1) { STP = "Step: 0.010 "; }
                if (UC.GetLED(150) == true && MPGmode > 1) { STP = "Step: 0.100 "; }
                if (UC.GetLED(151) == true && MPGmode > 1) { STP = "Step: 1.000 "; }
                Stat2 = STP.ToCharArray();
                int L = Stat2.Length;
                if (L > 11) L = 11;
                for (int i = 0; i < L; i++) { ADS[11 + i] = Stat2[i]; }
            }
            for (int i = 0; i < 24; i++) { DD[3, i] = ADS[i]; }
            {
                // Row 3 has no FroSro mark, only the jog-axis mark or codes 23,23.
                if (MPGmode != 4 && EncJogAxis == (TG[3 + TGkomp] - 1) && (Mode == 1 || Mode == 2 || Mode == 3) && UC.GetLED(54) == false && UC.GetLED(25) == false)
                {
                    DD[3, 22] = (char)0;
                    DD[3, 23] = (char)10;
                }
                else
                {
                    DD[3, 22] = (char)23;
                    DD[3, 23] = (char)23;
                }
            }


        }

        /// <summary>
        /// Clears ADS, then for axis number A (1 to 6) writes a letter, a colon and the position
        /// padded to 8 characters into columns 0 to 9. Machine position is used when LED 62 is lit
        /// and the other position otherwise. A of 0 or above 6 leaves the row blank.
        /// </summary>
        void AxisCoord(int A)
        {
            char[] Data = new char[10];

            // ADS is shared between rows, so the status text of the previous row must be cleared
            // here before this row's text is written.
            for (int n = 0; n < 24; n++) { ADS[n] = ' '; }

            // Each block below repeats this pattern: for A 1 to 6, the letters X, Y, Z, A, B, C,
            // and the format f0 to f4 chosen by Tizedes.
            if (A == 1)
            {
                if (Tizedes == 0)
                {
                    if (UC.GetLED(62) == true)
                    {
                        // For example, with Tizedes 2 and a position of 12.5, "{0:f2}" gives
                        // "12.50", PadLeft(8) gives "   12.50", and the row starts "X:   12.50". A
                        // value wider than 8 characters is not cut, so the text can run past
                        // column 9.
                        string XS = string.Format("{0:f0}", UC.GetXmachpos());
                        Data = ("X:" + XS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                    else
                    {
                        string XS = string.Format("{0:f0}", UC.GetXpos());
                        Data = ("X:" + XS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                }
                if (Tizedes == 1)
                {
                    if (UC.GetLED(62) == true)
                    {
                        string XS = string.Format("{0:f1}", UC.GetXmachpos());
                        Data = ("X:" + XS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                    else
                    {
                        string XS = string.Format("{0:f1}", UC.GetXpos());
                        Data = ("X:" + XS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                }
                if (Tizedes == 2)
                {
                    if (UC.GetLED(62) == true)
                    {
                        string XS = string.Format("{0:f2}", UC.GetXmachpos());
                        Data = ("X:" + XS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                    else
                    {
                        string XS = string.Format("{0:f2}", UC.GetXpos());
                        Data = ("X:" + XS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                }
                if (Tizedes == 3)
                {
                    if (UC.GetLED(62) == true)
                    {
                        string XS = string.Format("{0:f3}", UC.GetXmachpos());
                        Data = ("X:" + XS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                    else
                    {
                        string XS = string.Format("{0:f3}", UC.GetXpos());
                        Data = ("X:" + XS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                }
                if (Tizedes == 4)
                {
                    if (UC.GetLED(62) == true)
                    {
                        string XS = string.Format("{0:f4}", UC.GetXmachpos());
                        Data = ("X:" + XS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                    else
                    {
                        string XS = string.Format("{0:f4}", UC.GetXpos());
                        Data = ("X:" + XS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                }
            }

            if (A == 2)
            {
                if (Tizedes == 0)
                {
                    if (UC.GetLED(62) == true)
                    {
                        string YS = string.Format("{0:f0}", UC.GetYmachpos());
                        Data = ("Y:" + YS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                    else
                    {
                        string YS = string.Format("{0:f0}", UC.GetYpos());
                        Data = ("Y:" + YS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                }
                if (Tizedes == 1)
                {
                    if (UC.GetLED(62) == true)
                    {
                        string YS = string.Format("{0:f1}", UC.GetYmachpos());
                        Data = ("Y:" + YS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                    else
                    {
                        string YS = string.Format("{0:f1}", UC.GetYpos());
                        Data = ("Y:" + YS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                }
                if (Tizedes == 2)
                {
                    if (UC.GetLED(62) == true)
                    {
                        string YS = string.Format("{0:f2}", UC.GetYmachpos());
                        Data = ("Y:" + YS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                    else
                    {
                        string YS = string.Format("{0:f2}", UC.GetYpos());
                        Data = ("Y:" + YS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                }
                if (Tizedes == 3)
                {
                    if (UC.GetLED(62) == true)
                    {
                        string YS = string.Format("{0:f3}", UC.GetYmachpos());
                        Data = ("Y:" + YS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                    else
                    {
                        string YS = string.Format("{0:f3}", UC.GetYpos());
                        Data = ("Y:" + YS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                }
                if (Tizedes == 4)
                {
                    if (UC.GetLED(62) == true)
                    {
                        string YS = string.Format("{0:f4}", UC.GetYmachpos());
                        Data = ("Y:" + YS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                    else
                    {
                        string YS = string.Format("{0:f4}", UC.GetYpos());
                        Data = ("Y:" + YS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                }
            }

            if (A == 3)
            {
                if (Tizedes == 0)
                {
                    if (UC.GetLED(62) == true)
                    {
                        string ZS = string.Format("{0:f0}", UC.GetZmachpos());
                        Data = ("Z:" + ZS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                    else
                    {
                        string ZS = string.Format("{0:f0}", UC.GetZpos());
                        Data = ("Z:" + ZS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                }
                if (Tizedes == 1)
                {
                    if (UC.GetLED(62) == true)
                    {
                        string ZS = string.Format("{0:f1}", UC.GetZmachpos());
                        Data = ("Z:" + ZS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                    else
                    {
                        string ZS = string.Format("{0:f1}", UC.GetZpos());
                        Data = ("Z:" + ZS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                }
                if (Tizedes == 2)
                {
                    if (UC.GetLED(62) == true)
                    {
                        string ZS = string.Format("{0:f2}", UC.GetZmachpos());
                        Data = ("Z:" + ZS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                    else
                    {
                        string ZS = string.Format("{0:f2}", UC.GetZpos());
                        Data = ("Z:" + ZS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                }
                if (Tizedes == 3)
                {
                    if (UC.GetLED(62) == true)
                    {
                        string ZS = string.Format("{0:f3}", UC.GetZmachpos());
                        Data = ("Z:" + ZS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                    else
                    {
                        string ZS = string.Format("{0:f3}", UC.GetZpos());
                        Data = ("Z:" + ZS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                }
                if (Tizedes == 4)
                {
                    if (UC.GetLED(62) == true)
                    {
                        string ZS = string.Format("{0:f4}", UC.GetZmachpos());
                        Data = ("Z:" + ZS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                    else
                    {
                        string ZS = string.Format("{0:f4}", UC.GetZpos());
                        Data = ("Z:" + ZS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                }
            }

            if (A == 4)
            {
                if (Tizedes == 0)
                {
                    if (UC.GetLED(62) == true)
                    {
                        string AS = string.Format("{0:f0}", UC.GetAmachpos());
                        Data = ("A:" + AS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                    else
                    {
                        string AS = string.Format("{0:f0}", UC.GetApos());
                        Data = ("A:" + AS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                }
                if (Tizedes == 1)
                {
                    if (UC.GetLED(62) == true)
                    {
                        string AS = string.Format("{0:f1}", UC.GetAmachpos());
                        Data = ("A:" + AS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                    else
                    {
                        string AS = string.Format("{0:f1}", UC.GetApos());
                        Data = ("A:" + AS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                }
                if (Tizedes == 2)
                {
                    if (UC.GetLED(62) == true)
                    {
                        string AS = string.Format("{0:f2}", UC.GetAmachpos());
                        Data = ("A:" + AS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                    else
                    {
                        string AS = string.Format("{0:f2}", UC.GetApos());
                        Data = ("A:" + AS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                }
                if (Tizedes == 3)
                {
                    if (UC.GetLED(62) == true)
                    {
                        string AS = string.Format("{0:f3}", UC.GetAmachpos());
                        Data = ("A:" + AS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                    else
                    {
                        string AS = string.Format("{0:f3}", UC.GetApos());
                        Data = ("A:" + AS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                }
                if (Tizedes == 4)
                {
                    if (UC.GetLED(62) == true)
                    {
                        string AS = string.Format("{0:f4}", UC.GetAmachpos());
                        Data = ("A:" + AS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                    else
                    {
                        string AS = string.Format("{0:f4}", UC.GetApos());
                        Data = ("A:" + AS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                }
            }

            if (A == 5)
            {
                if (Tizedes == 0)
                {
                    if (UC.GetLED(62) == true)
                    {
                        string BS = string.Format("{0:f0}", UC.GetBmachpos());
                        Data = ("B:" + BS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                    else
                    {
                        string BS = string.Format("{0:f0}", UC.GetBpos());
                        Data = ("B:" + BS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                }
                if (Tizedes == 1)
                {
                    if (UC.GetLED(62) == true)
                    {
                        string BS = string.Format("{0:f1}", UC.GetBmachpos());
                        Data = ("B:" + BS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                    else
                    {
                        string BS = string.Format("{0:f1}", UC.GetBpos());
                        Data = ("B:" + BS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                }
                if (Tizedes == 2)
                {
                    if (UC.GetLED(62) == true)
                    {
                        string BS = string.Format("{0:f2}", UC.GetBmachpos());
                        Data = ("B:" + BS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                    else
                    {
                        string BS = string.Format("{0:f2}", UC.GetBpos());
                        Data = ("B:" + BS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                }
                if (Tizedes == 3)
                {
                    if (UC.GetLED(62) == true)
                    {
                        string BS = string.Format("{0:f3}", UC.GetBmachpos());
                        Data = ("B:" + BS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                    else
                    {
                        string BS = string.Format("{0:f3}", UC.GetBpos());
                        Data = ("B:" + BS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                }
                if (Tizedes == 4)
                {
                    if (UC.GetLED(62) == true)
                    {
                        string BS = string.Format("{0:f4}", UC.GetBmachpos());
                        Data = ("B:" + BS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                    else
                    {
                        string BS = string.Format("{0:f4}", UC.GetBpos());
                        Data = ("B:" + BS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                }
            }

            if (A == 6)
            {
                if (Tizedes == 0)
                {
                    if (UC.GetLED(62) == true)
                    {
                        string CS = string.Format("{0:f0}", UC.GetCmachpos());
                        Data = ("C:" + CS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                    else
                    {
                        string CS = string.Format("{0:f0}", UC.GetCpos());
                        Data = ("C:" + CS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                }
                if (Tizedes == 1)
                {
                    if (UC.GetLED(62) == true)
                    {
                        string CS = string.Format("{0:f1}", UC.GetCmachpos());
                        Data = ("C:" + CS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                    else
                    {
                        string CS = string.Format("{0:f1}", UC.GetCpos());
                        Data = ("C:" + CS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                }
                if (Tizedes == 2)
                {
                    if (UC.GetLED(62) == true)
                    {
                        string CS = string.Format("{0:f2}", UC.GetCmachpos());
                        Data = ("C:" + CS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                    else
                    {
                        string CS = string.Format("{0:f2}", UC.GetCpos());
                        Data = ("C:" + CS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                }
                if (Tizedes == 3)
                {
                    if (UC.GetLED(62) == true)
                    {
                        string CS = string.Format("{0:f3}", UC.GetCmachpos());
                        Data = ("C:" + CS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                    else
                    {
                        string CS = string.Format("{0:f3}", UC.GetCpos());
                        Data = ("C:" + CS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                }
                if (Tizedes == 4)
                {
                    if (UC.GetLED(62) == true)
                    {
                        string CS = string.Format("{0:f4}", UC.GetCmachpos());
                        Data = ("C:" + CS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                    else
                    {
                        string CS = string.Format("{0:f4}", UC.GetCpos());
                        Data = ("C:" + CS.PadLeft(8)).ToCharArray();
                        Array.Copy(Data, ADS, Data.Length);
                    }
                }
            }
        }

        /// <summary>
        /// Returns 0 to 5 for the first lit LED among 155 to 160. If none is lit, it returns 0, the
        /// same as axis 0.
        /// </summary>
        private int GetEncJogAxis()
        {
            if (UC.GetLED(155) == true) return 0;
            if (UC.GetLED(156) == true) return 1;
            if (UC.GetLED(157) == true) return 2;
            if (UC.GetLED(158) == true) return 3;
            if (UC.GetLED(159) == true) return 4;
            if (UC.GetLED(160) == true) return 5;
            return 0;
        }

        /// <summary>
        /// Clamps the axis to 0 to 5 and calls button 220 + Axis. For example, axis 3 calls button
        /// 223.
        /// </summary>
        private void SetEncJogAxis(int Axis)
        {
            if (Axis < 0) Axis = 0;
            if (Axis > 5) Axis = 5;

            UC.Callbutton(220 + Axis);
        }

        /// <summary>
        /// Maps the lit jog-mode LED to 0 (LED 145 or 146), 1 (152), 2 (153) or 3 (154). If none is
        /// lit, it returns 0.
        /// </summary>
        private int GetJogMode()
        {
            if (UC.GetLED(145) == true) return 0;
            if (UC.GetLED(146) == true) return 0;
            if (UC.GetLED(152) == true) return 1;
            if (UC.GetLED(153) == true) return 2;
            if (UC.GetLED(154) == true) return 3;
            return 0;
        }


        /// <summary>
        /// Sends the derived settings values along with RFCH and Region. The result is true when
        /// the settings call returns a value above 0.
        /// </summary>
        public bool DisplaySetting()
        {
		    
            // For example, LEDido 1 gives 20, LCDido 1 gives 20, and LEDfeny 10 gives 250.
            int IA = (LEDido + 1) * 10;
            int J0 = (LCDido + 1) * 10;
            int K0 = LEDfeny * 25;

            if(UCR200Plugin.UCR200Settings(IA, J0, K0,RFCH,Region) > 0)
            {
                return true;
            }

            return false;

        }

        /// <summary>
        /// Rebuilds DD, then sends rows 0 to 3 in order. If any row's send returns a value above 0,
        /// it returns true at once and the remaining rows are not sent.
        /// </summary>
        public bool SendDisplayData()
        {
            AdatKonvertDD();			            //Fill the data for display

                for (int i1 = 0; i1 < 4; i1++ )
                {
                     // Only columns 0 to 21 go through Txt. Columns 22 and 23 go as separate
                     // arguments.
                     for (int i2 = 0; i2 < 22; i2++)
                     {
                         Txt[i2] = DD[i1,i2];
                     }
                   if(UCR200Plugin.UCR200Display(i1, Txt, DD[i1,22], DD[i1,23]) > 0)
                   {
                       return true;
                   }
                }
            return false;

        }

        /// <summary>
        /// Reads keys, the encoder count, the RF link and a value used for RFant. When the status
        /// call returns above 0, it only updates RFconnectL and returns true. No keys or encoder
        /// moves are handled in that case.
        /// </summary>
        public bool GetDisplayStatus()
        {
             int KK = 0, EK = 0,res=0;
            bool Rf = false;

            // The locals start at 0 and false, so whatever the call does not set stays at those
            // values.
            if(UCR200Plugin.UCR200Status(ref KK, ref EK, ref Rf, ref res) >0)
            {
                RFconnectL = RFconnect;
                return true;
            }

            // A lost link is reported only on the sixth read in a row without a link. A single
            // read with a link restores it at once.
            if (Rf == false)
            {
                RFconnectCount++;
                if (RFconnectCount > 5)
                {
                    RFconnect = false;
                    RFconnectCount = 0;
                }
            }
            else
            {
                RFconnect = true;
                RFconnectCount = 0;
            }

            // For example, a res of 7 gives an RFant of 70 when USBState is 1. Otherwise it is
            // fixed at 500.
            if (USBState == 1)
            {
                RFant = res*10;
            }
            else
            {
                RFant = 500;
            }
            KeyKod = KK;
            MPG = EK;
            
            // Keys run before the encoder, and RFconnectL is updated only afterwards. This way
            // MPGkezeles still sees a true-to-false change of RFconnect made in this same call.
            KeyEvent();
            MPGkezeles();
            RFconnectL = RFconnect;
            return false;
        }

/// <summary>
/// Applies the encoder count according to MPGmode. Mode 1 sets a continuous jog speed, mode 2
/// queues rate-limited step moves, and mode 3 queues step moves on every call. If FroSro is 1 or 2,
/// the sign of MPG then also presses the matching up or down button.
/// </summary>
private void MPGkezeles()
{
if (MPGmode == 1)
{
// When the RF link drops during continuous jog, the jog is stopped with speed 0 instead of using
// the stale count.
if (RFconnectL == true && RFconnect == false)
{
UC.JogOnSpeed(EncJogAxis, false, 0);
}
else
{
 bool MPGDirection = false;
 int i;
 // The counter moves before the store, so with MPGFilter 4 the samples go to slots 1, 2, 3, 0, 1
 // and so on.
 MPGFilterCount = MPGFilterCount + 1;
                if (MPGFilterCount >= MPGFilter || MPGFilterCount > 25) MPGFilterCount = 0;
                MPGStepCount[MPGFilterCount] = MPG;
                // Moving average of the first MPGFilter slots. For example, samples 2, 2, 3, 1
                // give a Summa of 8 and an MPGVel of 2.0.
                if (MPGFilter > 1)
                {
                    Summa = 0;
                    for(i=0;i<MPGFilter;i++)
                    {
                        Summa = Summa + MPGStepCount[i];
                    }
 MPGVel = Summa / (double)MPGFilter;
                }
                else
                {
                    MPGVel = MPGStepCount[0];
                }
 
 // Continuing the example, 2.0 times 5 gives 10, and with GetMPGSpeed at 10 this gives 10*10/100 =
 // 1.0.
 JogVelMax = MPGVel * MPGSpeedMultiplier;
 JogVelMax = JogVelMax * GetMPGSpeed()/100;
 
 // The speed is clamped to -100..100. A negative value then becomes its magnitude with the
 // direction flag set, because JogOnSpeed takes a direction and a non-negative speed.
 if (JogVelMax > 100) JogVelMax = 100;
 if (JogVelMax < -100) JogVelMax = -100;

 if (JogVelMax < 0)
 {
 JogVelMax = Math.Abs(JogVelMax);
 MPGDirection = true;
 }

 UC.JogOnSpeed(EncJogAxis,MPGDirection,JogVelMax);

}

}


// Mode 2 counts each call with any nonzero count as a single detent of one step size, whatever the
// size of the count.
if (MPGmode == 2)
{
if (MPG > 0) MPG = 1;
if (MPG < 0) MPG = -1;


// Adds one step size per detent. If no step LED is lit, the step size is 0 and nothing builds up.
MPGsumma = MPGsumma + MPG * GetMPGStep();


MPG = 0;


// Once at least one axis step has built up, MPGsumma is rounded half away from zero into whole
// steps in MPG. For example, with 0.001 per step, an MPGsumma of 0.0105 gives 10.5 + 0.5 = 11.0,
// so MPG is 11, and 0.0105 - 0.011 = -0.0005 carries over.
if (Math.Abs(MPGsumma) >= GetAxisStepPer(EncJogAxis))
{
double MPG2 = 0;

if (MPGsumma > 0)
{
MPG2 = (MPGsumma / GetAxisStepPer(EncJogAxis)) + (0.5);
}
else
{
MPG2 = (MPGsumma / GetAxisStepPer(EncJogAxis)) - (0.5);
}
MPG = (int) MPG2;

MPGsumma = MPGsumma - MPG * GetAxisStepPer(EncJogAxis);
}



// A move is queued only when the countdown has reached 0. Steps computed while it is still
// counting have already been taken out of MPGsumma and are not queued.
if (MPGTimeCount > 0) { MPGTimeCount--; }
if (MPGTimeCount == 0)
{
if (MPG > 0) { UC.AddLinearMoveRel(EncJogAxis, GetAxisStepPer(EncJogAxis), Math.Abs(MPG), GetMPGSpeed(), false); }
if (MPG < 0) { UC.AddLinearMoveRel(EncJogAxis, GetAxisStepPer(EncJogAxis), Math.Abs(MPG), GetMPGSpeed(), true); }

}
// Any nonzero step count restarts the 9-call countdown.
if (MPG != 0) { MPGTimeCount = 9; }
}

// Mode 3 uses the raw signed count, so a count of 3 at step 0.01 adds 0.03. It has no countdown
// and queues a move on every call that yields whole steps.
if (MPGmode == 3)
{ 


MPGsumma = MPGsumma + MPG * GetMPGStep();


MPG = 0;


if (Math.Abs(MPGsumma) >= GetAxisStepPer(EncJogAxis))
{
double MPG2 = 0;

if (MPGsumma > 0)
{
MPG2 = (MPGsumma / GetAxisStepPer(EncJogAxis)) + (0.5);
}
else
{
MPG2 = (MPGsumma / GetAxisStepPer(EncJogAxis)) - (0.5);
}
MPG = (int)MPG2;

MPGsumma = MPGsumma - MPG * GetAxisStepPer(EncJogAxis);
}



                // The number of steps goes as a magnitude, and the sign picks the direction flag.
                // The speed is the GetMPGSpeed percentage.
                if (MPG > 0) { UC.AddLinearMoveRel(EncJogAxis, GetAxisStepPer(EncJogAxis), Math.Abs(MPG), GetMPGSpeed(), false); }
                if (MPG < 0) { UC.AddLinearMoveRel(EncJogAxis, GetAxisStepPer(EncJogAxis), Math.Abs(MPG), GetMPGSpeed(), true); }
}

            // This runs in every mode. In mode 0, MPG is the raw count. In modes 2 and 3 it is the
            // rounded step count, so a count too small to make a whole step presses nothing.
            if (FroSro == 1)
            {
                if (MPG < 0) { UC.Callbutton(133); }
                if (MPG > 0) { UC.Callbutton(132); }
            }
            if (FroSro == 2)
            {
                if (MPG < 0) { UC.Callbutton(135); }
                if (MPG > 0) { UC.Callbutton(134); }
            }

}

/// <summary>
/// Returns the distance of one axis step as 1 divided by a field. The axis is clamped to 0 to 5,
/// and the field number goes up by 15 per axis.
/// </summary>
private double GetAxisStepPer(int Axis)
{
            if (Axis < 0) Axis = 0;
            if (Axis > 5) Axis = 5;
            
            // For example, axis 0 reads field 8 and axis 2 reads field 38.
            int C = 8 + Axis * 15;

            // For example, a field value of 1000 gives 0.001 per step. A value of 0 gives infinity
            // in double division, so no total in MPGkezeles ever reaches it.
            return (1.0 / UC.Getfielddouble(true, C));
        }

/// <summary>
/// MPGseb 0, 1 and 2 give fixed percentages of 100, 10 and 1. Any other value, normally 3, reads
/// field 913.
/// </summary>
private double GetMPGSpeed(){
    if (MPGseb == 0) { return 100; }
        if (MPGseb == 1) { return 10; }
        if (MPGseb == 2) { return 1; }
        return UC.Getfielddouble(false, 913);
}

/// <summary>
/// Returns the step size of the first lit LED among 148 to 151. If none is lit, it returns 0, and
/// modes 2 and 3 then make no moves.
/// </summary>
private double GetMPGStep()
{
if (UC.GetLED(148) == true) { return 0.001; }
                if (UC.GetLED(149) == true) { return 0.010; }
                if (UC.GetLED(150) == true) { return 0.100; }
                if (UC.GetLED(151) == true) { return 1.000; }
                return 0;
}

/// <summary>
/// Turns key presses into button calls and into changes of State, MPGmode, MPGseb, FroSro, TGkomp2
/// and the jog axis. Each key index acts only on the call where KeyCheckDown sees its press. The
/// keys are checked in the order 0 to 4, then 8, then 5 to 7.
/// </summary>
void KeyEvent()
{
            // MPGJogOff is called when KeyTime is counting through 1, or on every call while LED
            // 236 is lit. KeyTime then counts down to 0 and stops there.
            if (KeyTime == 1 || UC.GetLED(236)==true)
            {
                UC.MPGJogOff(0);
            }
            if (KeyTime != 0) {KeyTime--;}

  
        
            // Key 0 starts from idle (LED 18) and clears MPGmode. It resumes with button 524 when
            // LED 217 is lit and State is 2. Otherwise it sets State 2 with button 523.
            if (KeyCheckDown(0))  //Run    OK!
            {
                
                if (UC.GetLED(18) == true)
                {
                    MPGmode = 0;
                    State = 1;
                    UC.Callbutton(128);
                }
                else if (UC.GetLED(217) == true && State == 2)
                {
                    State = 1;
                    UC.Callbutton(524);
                }
                else
                {
                    State = 2;
                    UC.Callbutton(523);
                    
                }
            }
        
            // Key 1 calls button 130 when LED 54 is lit, or button 127 when LED 18 is lit, and in
            // both cases clears State and FroSro. Otherwise it only calls button 130.
            if (KeyCheckDown(1))  //Pause
            {
                if (UC.GetLED(54) == true)
                {
                    UC.Callbutton(130);
                    State = 0;
                    FroSro = 0;
                }
                else if (UC.GetLED(18) == true)
                {
                    UC.Callbutton(127);
                    State = 0;
                    FroSro = 0;
                }
                else { UC.Callbutton(130); }
            }
        
            // Key 2 calls button 144 and clears FroSro. State becomes 3 only if LED 25 is already
            // lit at this point.
            if (KeyCheckDown(2))  //Reset    OK!
            {
                UC.Callbutton(144);
                if (UC.GetLED(25) == true) State = 3;
                FroSro = 0;
            }
        
            if (KeyCheckDown(3))  //FS     OK!
            {
                UC.Callbutton(114);
            }
        
            // Key 4 works only when idle in a jog mode, and calls button 100 + n for the lit LED
            // 155 + n.
            if (KeyCheckDown(4) && State == 0 && MPGmode != 0)  //Axis
            {
                if (UC.GetLED(155) == true) { UC.Callbutton(100); }
                if (UC.GetLED(156) == true) { UC.Callbutton(101); }
                if (UC.GetLED(157) == true) { UC.Callbutton(102); }
                if (UC.GetLED(158) == true) { UC.Callbutton(103); }
                if (UC.GetLED(159) == true) { UC.Callbutton(104); }
                if (UC.GetLED(160) == true) { UC.Callbutton(105); }
            }

            // In mode 0, key 8 steps through the display layouts. In jog modes it moves the jog
            // axis to the next usable axis.
            if (KeyCheckDown(8))  //Axis shift
            {
                if (MPGmode == 0)
                {
                    // With fewer than 5 axes, or once FroSro is not 0, FroSro cycles 0, 1, 2, 0.
                    // With 6 axes, TGkomp2 first goes 0, 1, 2, and the next press sets it to 0 and
                    // FroSro to 1. With 5 axes it goes 0, 1 before that. For example, 6 axes with
                    // TGkomp2 at 2 show TG[2..5].
                    if (FroSro > 0 || TGnum < 5)
                    {
                        FroSro++;
                        if (FroSro > 2) { FroSro = 0; }
                    }
                    else if (TGnum == 6 && FroSro == 0)
                    {
                        if (TGkomp2 >= 2) 
                        { 
                        TGkomp2 = 0;
                        FroSro = 1;
                        }
                        else{ TGkomp2++; }
                    }
                    else if (TGnum == 5 && FroSro == 0)
                    {
                        if (TGkomp2 >= 1)
                        {
                            TGkomp2 = 0;
                            FroSro = 1;
                        }
                        else { TGkomp2++; }
                    }
                }
                else
                {
                    
                        // The axis wraps from 5 to 0, and up to three more steps skip slave or
                        // disabled axes. If four axes in a row are unusable, it can stop on one of
                        // them.
                        if (EncJogAxis < 5) { EncJogAxis++; } else { EncJogAxis = 0; }
                        if (CheckSlave(EncJogAxis) == true || UC.Getcheckboxstate(true, 1 + (EncJogAxis * 9)) == false)
                        {
                            if (EncJogAxis < 5) { EncJogAxis++; } else { EncJogAxis = 0; }
                        }
                        if (CheckSlave(EncJogAxis) == true || UC.Getcheckboxstate(true, 1 + (EncJogAxis * 9)) == false)
                        {
                            if (EncJogAxis < 5) { EncJogAxis++; } else { EncJogAxis = 0; }
                        }
                        if (CheckSlave(EncJogAxis) == true || UC.Getcheckboxstate(true, 1 + (EncJogAxis * 9)) == false)
                        {
                            if (EncJogAxis < 5) { EncJogAxis++; } else { EncJogAxis = 0; }
                        }
                        // The choice is applied through the button, and it comes back into
                        // EncJogAxis through the LEDs on the next fill.
                        SetEncJogAxis(EncJogAxis);
                   
                }
            }
        
            // Key 5 cycles MPGmode when idle: 0 to 3, or 0 to 4 when THCEmulation is true. While
            // State is not 0, it only toggles between 0 and 4, and only when THCEmulation is true.
            if (KeyCheckDown(5))  //Mode
            {
			if (State == 0) 
			{
			                if (THCEmulation == false)
                            {
                                if (MPGmode < 3) 
                                { 
                                MPGmode++;
                                }
                                else
                                {
                                    // The jog axis is saved on leaving jog modes so that entering
                                    // mode 1 again restores it.
                                    LEncJogAxis = GetEncJogAxis();
                                    MPGmode = 0;  
                                }
                            }
                            else
                            {
                                if (MPGmode < 4) 
                                { 
                                MPGmode++;
                                }
                                else
                                {
                                    LEncJogAxis = GetEncJogAxis();
                                    MPGmode = 0;  
                                }
                            }
				
				
				
				
			    // Mode 4 gets no button call. It is kept only in MPGmode, which AdatKonvertDD does
			    // not reset while it is 4.
			    if (MPGmode == 0) { UC.Callbutton(161); }
                if (MPGmode == 1) { SetEncJogAxis(LEncJogAxis); UC.Callbutton(226); }
                if (MPGmode == 2) { UC.Callbutton(227); }
                if (MPGmode == 3) { UC.Callbutton(228); }
			}
			else
			{
		        if (THCEmulation == true)
                {
                    if (MPGmode == 0) 
				    { 
				    MPGmode = 4;
                    }
                    else
                    {
                        MPGmode = 0;
                    }
                }
			
			}
			}
        
            // Key 6 works only when idle, and cycles MPGseb 0, 1, 2, 3, 0. This sets the speed
            // that GetMPGSpeed returns and that row 2 shows.
            if (KeyCheckDown(6) && State == 0)  //MPG% = Jog cont F
            {
                MPGseb++;
                
                if(MPGseb>3){MPGseb=0;}



            }
        
            // Key 7 works only when idle, and calls a button chosen by the lit step LED. The
            // else-if chain checks LED 148 first.
            if (KeyCheckDown(7)  && State == 0)  //StepState
            {
                if (UC.GetLED(148) == true)
                {
                    UC.Callbutton(164);
                }
                else if (UC.GetLED(149) == true)
                {
                    UC.Callbutton(165);
                }
                else if (UC.GetLED(150) == true)
                {
                    UC.Callbutton(166);
                }
                else if (UC.GetLED(151) == true)
                {
                    UC.Callbutton(241);
                }
                
            }
}

        /// <summary>
        /// Axes 0 to 2 are never slaves. Axis 3, 4 or 5 is a slave when any of comboboxes 1 to 3
        /// holds "A", "B" or "C" in that order.
        /// </summary>
        private bool CheckSlave(int Axis)
        {
            if (Axis == 0) return false;
            if (Axis == 1) return false;
            if (Axis == 2) return false;
            if (Axis == 3)
            {
                if (UC.Getcomboboxselection(true, 1) == "A" || UC.Getcomboboxselection(true, 2) == "A" || UC.Getcomboboxselection(true, 3) == "A") return true;
            }
            if (Axis == 4)
            {
                if (UC.Getcomboboxselection(true, 1) == "B" || UC.Getcomboboxselection(true, 2) == "B" || UC.Getcomboboxselection(true, 3) == "B") return true;
            }
            if (Axis == 5)
            {
                if (UC.Getcomboboxselection(true, 1) == "C" || UC.Getcomboboxselection(true, 2) == "C" || UC.Getcomboboxselection(true, 3) == "C") return true;
            }
            return false;

        }
        /// <summary>
        /// Returns true only on the call where key Nyg's bit is set in KeyKod and not yet in
        /// KeyKodL. For example, key 2 held for three reads gives true, false, false, and after
        /// release the bit is cleared, so the next press reports again.
        /// </summary>
        private bool KeyCheckDown(int Nyg)
        {
            bool status=false;
            if ((KeyKod & KeyB[Nyg])>0 && (KeyKodL & KeyB[Nyg])== 0)
            {
               status=true;
               KeyKodL = KeyKodL |  KeyB[Nyg];
            }
            if ((KeyKod & KeyB[Nyg])== 0 && (KeyKodL & KeyB[Nyg])>0)
            {
                // Subtracting from 0xFFFF clears just this key's bit, because every KeyB bit is
                // below 0x10000.
                KeyKodL = KeyKodL & (0xFFFF - KeyB[Nyg]);
            }
            return status;
        }
    }
}
