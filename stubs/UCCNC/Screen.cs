// Stand-in for the CNC control host's screens (the main screen AS3 and the jog screen AS3jog).
// Nothing is drawn: fields, checkboxes, comboboxes, buttons, lists, colour pickers and sliders are
// kept by number, the Add… calls register them, and the getters read them back.
using System.Collections.Generic;
using System.Globalization;

namespace UCCNC
{
    public class Screen
    {
        public Dictionary<int, string> Fields = new Dictionary<int, string>();
        public Dictionary<int, bool> Checkboxes = new Dictionary<int, bool>();
        public Dictionary<int, bool> Buttons = new Dictionary<int, bool>();
        public Dictionary<int, List<string>> Comboitems = new Dictionary<int, List<string>>();
        public Dictionary<int, string> Comboselections = new Dictionary<int, string>();
        public Dictionary<int, List<string>> Lists = new Dictionary<int, List<string>>();
        public Dictionary<int, int> Colors = new Dictionary<int, int>();
        public Dictionary<int, int> Sliders = new Dictionary<int, int>();
        /// <summary>Every registered element that holds no value: "label", "led", "tab" and so on.</summary>
        public List<string> Elements = new List<string>();

        static T Get<T>(Dictionary<int, T> d, int n, T absent) { T v; return d.TryGetValue(n, out v) ? v : absent; }
        static List<string> Items(Dictionary<int, List<string>> d, int n)
        {
            if (!d.ContainsKey(n)) d[n] = new List<string>();
            return d[n];
        }

        public string Getfield(int fieldnumber) { return Get(Fields, fieldnumber, "0"); }
        public double Getfielddouble(int labelnumber) { return double.Parse(Getfield(labelnumber), CultureInfo.InvariantCulture); }
        public int Getfieldint(int labelnumber) { return (int)Getfielddouble(labelnumber); }
        public void Setfield(double val, int fieldnumber) { Fields[fieldnumber] = val.ToString(CultureInfo.InvariantCulture); }
        public void Setfieldtext(string val, int fieldnumber) { Fields[fieldnumber] = val; }
        public void Filterfieldtext(string val, int labelnumber) { Fields[labelnumber] = val; }
        public void Validatefield(int fieldnumber) { }
        public void Focusoutoffield() { }

        public bool Getbutton(int buttonumber) { return Buttons.ContainsKey(buttonumber); }
        public bool Getbuttonstate(int buttonumber) { return Get(Buttons, buttonumber, false); }
        public void Switchbutton(bool Ison, int Buttonnumber) { Buttons[Buttonnumber] = Ison; }
        public void Sendallbuttonsup() { foreach (int n in new List<int>(Buttons.Keys)) Buttons[n] = false; }
        public bool Getcheckboxstate(int checkboxnumber) { return Get(Checkboxes, checkboxnumber, false); }
        public void Setcheckboxstate(bool Ison, int Boxnumber) { Checkboxes[Boxnumber] = Ison; }

        public void Addcomboboxitem(string val, int labelnumber) { Items(Comboitems, labelnumber).Add(val); }
        public void Clearcomboboxitems(int labelnumber) { Items(Comboitems, labelnumber).Clear(); }
        public void Validatenewcomboboxitems(int labelnumber) { }
        public string Getcomboboxselection(int labelnumber) { return Get(Comboselections, labelnumber, ""); }
        public void Updatecomboboxselection(int selectedindex, int labelnumber)
        {
            List<string> items = Items(Comboitems, labelnumber);
            if (selectedindex >= 0 && selectedindex < items.Count) Comboselections[labelnumber] = items[selectedindex];
        }

        public void Additemtolist(string val, int labelnumber) { Items(Lists, labelnumber).Add(val); }
        public void Clearlist(int labelnumber) { Items(Lists, labelnumber).Clear(); }
        public int Getselectedindexinlist(int labelnumber) { return Items(Lists, labelnumber).Count > 0 ? 0 : -1; }
        public void Setcolorpickercolor(int theColor, int IDnumber) { Colors[IDnumber] = theColor; }
        public int Getcolorpickercolor(int labelnumber) { return Get(Colors, labelnumber, 0); }
        public void Setslider(int value, int fieldnumber) { if (Sliders.ContainsKey(fieldnumber)) Sliders[fieldnumber] = value; }

        public void Addlist(string labelfont, string textalign, int fontsize, int fontcolor, int posX, int posY, int Width, int Height, int labelnumber, int layernumber) { Items(Lists, labelnumber); }
        public void Addbutton(double x, double y, double w, double h, bool toggletype, bool blinktype, int picturenumber, int buttonnumber, int layernumber) { Buttons[buttonnumber] = false; }
        public void Addcolorpick(double x, double y, double w, double h, int LEDnumber, int layernumber) { Colors[LEDnumber] = 0; }
        public void Addcombobox(int posX, int posY, int Width, int fontsize, int fontcolor, int Numberofaxis, int labelnumber, int layernumber) { Items(Comboitems, labelnumber); }
        public void Addcheckbox(string labeltext, string labelfont, int fontsize, int fontcolor, int posX, int posY, int boxnumber, int layernumber) { Checkboxes[boxnumber] = false; }
        public void Addfield(string labeltext, string labelfont, string textalign, int fontsize, int fontcolor, double posX, double posY, int intextboxwidth, string type, double min, double max, int labelnumber, int parentnumber) { Fields[labelnumber] = labeltext; }
        public void Addmdi(string labeltext, string labelfont, string textalign, int fontsize, int fontcolor, int posX, int posY, int intextboxwidth, int labelnumber, int parentnumber) { Fields[labelnumber] = labeltext; }
        public void Addslider(int x, int y, int length, int colorcode1, int colorcode2, int minvalue, int maxvalue, bool isvertical, int fieldnumber, int layernumber) { Sliders[fieldnumber] = minvalue; }
        public void Addled(double x, double y, double w, double h, int picturenumber, int LEDnumber, int layernumber) { Elements.Add("led " + LEDnumber); }
        public void Addbackground(double x, double y, double w, double h, int picturenumber, int backgroundnumber, int layernumber) { Elements.Add("background " + backgroundnumber); }
        public void Addfill(int fillcolor, int posX, int posY, int sizeX, int sizeY, double transparency, int labelnumber, int layernumber) { Elements.Add("fill " + labelnumber); }
        public void AddFENBENOR(int fillcolor, int posX, int posY, int sizeX, int sizeY, int labelnumber, int layernumber) { Elements.Add("FENBENOR " + labelnumber); }
        public void Addlabel(string labeltext, string labelfont, string textalign, int fontsize, int fontcolor, int posX, int posY, int layernumber) { Elements.Add("label " + labeltext); }
        public void Addcodeview(string labeltext, string labelfont, string textalign, int fontsize, int fontcolor, int posX, int posY, int Width, int Height, int layernumber) { Elements.Add("codeview " + labeltext); }
        public void Addtab(string labeltext, string labelfont, string textalign, int fontsize, int fontcolor, int posX, int posY, int labelwidth, int labelheight, int picturenumber, int labelnumber, int parentnumber) { Elements.Add("tab " + labelnumber); }
        public void Addtoolpath(int x, int y, int width, int height, int layer) { Elements.Add("toolpath " + layer); }
        public void selectlayer(int layernumber) { Elements.Add("layer " + layernumber); }
    }
}
