// Stand-in for AutoCAD's Autodesk.AutoCAD.Colors.Color: a colour by layer, by block, by index or by RGB.
using System;
namespace Autodesk.AutoCAD.Colors
{
    [Serializable]
    public sealed partial class Color
    {
        /// <summary>
        /// Only index colours 0 to 9 have values here, whereas AutoCAD's palette has 255 colours (1
        /// to 255). ColorIndex matches an RGB colour only against indices 1 to 9, and ColorValue
        /// gives white for 10 and above.
        /// </summary>
        private static readonly int[] Aci = { 0x000000, 0xFF0000, 0xFFFF00, 0x00FF00, 0x00FFFF, 0x0000FF, 0xFF00FF, 0xFFFFFF, 0x808080, 0xC0C0C0 };
        private Color(ColorMethod method, short index, byte r, byte g, byte b) { ColorMethod = method; index_ = index; Red = r; Green = g; Blue = b; }
        private readonly short index_;
        public ColorMethod ColorMethod { get; }
        public byte Red { get; }
        public byte Green { get; }
        public byte Blue { get; }
        public bool IsByLayer => ColorMethod == ColorMethod.ByLayer;
        public bool IsByBlock => ColorMethod == ColorMethod.ByBlock;
        public bool IsByAci => ColorMethod == ColorMethod.ByAci;
        public bool IsByColor => ColorMethod == ColorMethod.ByColor;
        public short ColorIndex
        {
            get
            {
                if (ColorMethod == ColorMethod.ByLayer) return 256;
                if (ColorMethod == ColorMethod.ByBlock) return 0;
                if (ColorMethod == ColorMethod.ByAci) return index_;
                int best = 7; double bestD = double.MaxValue;
                for (int i = 1; i < Aci.Length; i++)
                {
                    int c = Aci[i]; double d = Math.Pow(((c >> 16) & 255) - Red, 2) + Math.Pow(((c >> 8) & 255) - Green, 2) + Math.Pow((c & 255) - Blue, 2);
                    if (d < bestD) { bestD = d; best = i; }
                }
                return (short)best;
            }
        }
        public System.Drawing.Color ColorValue
        {
            get
            {
                if (ColorMethod == ColorMethod.ByColor) return System.Drawing.Color.FromArgb(Red, Green, Blue);
                int i = ColorIndex; int c = i >= 0 && i < Aci.Length ? Aci[i] : 0xFFFFFF;
                return System.Drawing.Color.FromArgb((c >> 16) & 255, (c >> 8) & 255, c & 255);
            }
        }
        public string ColorNameForDisplay => IsByLayer ? "ByLayer" : IsByBlock ? "ByBlock" : IsByColor ? $"{Red},{Green},{Blue}" : ColorIndex.ToString();
        /// <summary>Any method but by layer or by block gives an index (ACI) colour, as in AutoCAD.</summary>
        public static Color FromColorIndex(ColorMethod method, short index) =>
            method == ColorMethod.ByLayer || method == ColorMethod.ByBlock
                ? new Color(method, method == ColorMethod.ByLayer ? (short)256 : (short)0, 0, 0, 0)
                : new Color(ColorMethod.ByAci, index, 0, 0, 0);
        public static Color FromRgb(byte r, byte g, byte b) => new Color(ColorMethod.ByColor, 0, r, g, b);
        public static Color FromColor(System.Drawing.Color c) => FromRgb(c.R, c.G, c.B);
        public override bool Equals(object o) => o is Color c && c.ColorMethod == ColorMethod && c.ColorIndex == ColorIndex && c.Red == Red && c.Green == Green && c.Blue == Blue;
        public override int GetHashCode() => (int)ColorMethod ^ ColorIndex ^ (Red << 16 | Green << 8 | Blue);
        public override string ToString() => IsByColor ? $"RGB:{Red},{Green},{Blue}" : ColorNameForDisplay;
        internal static Color Parse(string s)
        {
            if (s == "ByLayer") return FromColorIndex(ColorMethod.ByLayer, 256);
            if (s == "ByBlock") return FromColorIndex(ColorMethod.ByBlock, 0);
            if (s.StartsWith("RGB:")) { var p = s.Substring(4).Split(','); return FromRgb(byte.Parse(p[0]), byte.Parse(p[1]), byte.Parse(p[2])); }
            return FromColorIndex(ColorMethod.ByAci, short.Parse(s));
        }
        /// <summary>Text form for the stand-in's drawing file.</summary>
        public static string Encode(Color c) => c.ToString();
        public static Color Decode(string s) => Parse(s);
    }
}
