// Stand-in for the CNC control host's motion controller interface (UC100). It moves nothing: the
// jog and laser calls print one line with their arguments and return 0, the laser picture is kept
// as received, and GetDebugData returns the ten values that the host stand-in's "debug" command
// sets.
using System;
using System.Linq;

namespace UCCNC
{
    public static class UC100
    {
        public struct LaserPictureData
        {
            public int LaserMode;
            public double StartPosX;
            public double StartPosY;
            public double Feed;
            public double PointXsize;
            public double PointYsize;
            public int ArrayXsize;
            public int ArrayYsize;
        }

        public static double[] DebugData = new double[10];
        /// <summary>The brightness rows of the picture last received.</summary>
        public static byte[][] Picture;

        public static int SetPictureData(LaserPictureData data, byte[][] BrightnessDataInput)
        {
            Picture = BrightnessDataInput;
            long sum = BrightnessDataInput.Sum(row => row.Sum(b => (long)b));
            Executer.Say("SetPictureData mode " + data.LaserMode + " start " + data.StartPosX + " " + data.StartPosY + " feed " + data.Feed
                + " point " + data.PointXsize + " " + data.PointYsize + " array " + data.ArrayXsize + " " + data.ArrayYsize + " brightness " + sum);
            return 0;
        }

        public static void GetDebugData(ref double D1, ref double D2, ref double D3, ref double D4, ref double D5, ref double D6, ref double D7, ref double D8, ref double D9, ref double D10)
        {
            double[] d = DebugData;
            D1 = d[0]; D2 = d[1]; D3 = d[2]; D4 = d[3]; D5 = d[4]; D6 = d[5]; D7 = d[6]; D8 = d[7]; D9 = d[8]; D10 = d[9];
        }

        public static int JogOnSpeed(int Axis, bool Dir, double Speed) { Executer.Say("JogOnSpeed " + Axis + " " + Dir + " " + Speed); return 0; }
        public static int AddLinearMoveRel(int Axis, double Step, int StepCount, double Speed, bool Dir) { Executer.Say("AddLinearMoveRel " + Axis + " " + Step + " " + StepCount + " " + Speed + " " + Dir); return 0; }
        public static int MPGJogOff(int MPG) { Executer.Say("MPGJogOff " + MPG); return 0; }
    }
}
