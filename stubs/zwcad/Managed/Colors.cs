// Stand-in for the ZWCAD host API: ZwSoft.ZwCAD.Colors (ACI and true colours).
using System;

namespace ZwSoft.ZwCAD.Colors
{
    public enum ColorMethod
    {
        ByBlock = 193,
        ByLayer = 192,
        ByColor = 194,
        ByAci = 195,
        ByPen = 196,
        Foreground = 197,
        LayerOff = 198,
        LayerFrozen = 199,
        None = 200,
    }

    public sealed class Color
    {
        private Color(ColorMethod method, short index, System.Drawing.Color rgb) { ColorMethod = method; ColorIndex = index; rgbValue = rgb; }
        private readonly System.Drawing.Color rgbValue;

        public ColorMethod ColorMethod { get; private set; }
        /// <summary>ACI number: 0 = ByBlock, 256 = ByLayer, 1..255 colours.</summary>
        public short ColorIndex { get; private set; }
        public bool IsByLayer { get { return ColorMethod == ColorMethod.ByLayer; } }
        public bool IsByBlock { get { return ColorMethod == ColorMethod.ByBlock; } }
        public bool IsByAci { get { return ColorMethod == ColorMethod.ByAci; } }
        public string ColorNameForDisplay { get { return IsByLayer ? "BYLAYER" : IsByBlock ? "BYBLOCK" : IsByAci ? ColorIndex.ToString() : rgbValue.R + "," + rgbValue.G + "," + rgbValue.B; } }

        public static Color FromColorIndex(ColorMethod colorMethod, short colorIndex)
        {
            if (colorMethod == ColorMethod.ByLayer || colorIndex == 256) return new Color(ColorMethod.ByLayer, 256, System.Drawing.Color.Empty);
            if (colorMethod == ColorMethod.ByBlock || colorIndex == 0) return new Color(ColorMethod.ByBlock, 0, System.Drawing.Color.Empty);
            if (colorIndex < 0 || colorIndex > 256) throw new ZwSoft.ZwCAD.Runtime.Exception(ZwSoft.ZwCAD.Runtime.ErrorStatus.InvalidInput, "colour index " + colorIndex);
            return new Color(ColorMethod.ByAci, colorIndex, System.Drawing.Color.Empty);
        }

        public static Color FromRgb(byte red, byte green, byte blue)
        {
            return new Color(ColorMethod.ByColor, NearestAci(red, green, blue), System.Drawing.Color.FromArgb(red, green, blue));
        }

        public static Color FromColor(System.Drawing.Color c) { return FromRgb(c.R, c.G, c.B); }

        /// <summary>The RGB value of the colour (the ACI palette value for index colours).</summary>
        public System.Drawing.Color ColorValue { get { return ColorMethod == ColorMethod.ByColor ? rgbValue : AciToRgb(ColorIndex); } }
        public byte Red { get { return ColorValue.R; } }
        public byte Green { get { return ColorValue.G; } }
        public byte Blue { get { return ColorValue.B; } }

        public static bool operator ==(Color a, Color b)
        {
            if (ReferenceEquals(a, b)) return true;
            if ((object)a == null || (object)b == null) return false;
            return a.ColorMethod == b.ColorMethod && a.ColorIndex == b.ColorIndex && (a.ColorMethod != ColorMethod.ByColor || a.rgbValue.ToArgb() == b.rgbValue.ToArgb());
        }
        public static bool operator !=(Color a, Color b) { return !(a == b); }
        public override bool Equals(object obj) { return this == (obj as Color); }
        public override int GetHashCode() { return ColorIndex; }
        public override string ToString() { return ColorNameForDisplay; }

        private static readonly int[] basic = { 0x000000, 0xFF0000, 0xFFFF00, 0x00FF00, 0x00FFFF, 0x0000FF, 0xFF00FF, 0xFFFFFF, 0x808080, 0xC0C0C0 };

        /// <summary>The standard ACI palette: 1-9 fixed, 10-249 hue wheel in 24 hues x 10 shades, 250-255 greys.</summary>
        internal static System.Drawing.Color AciToRgb(int aci)
        {
            if (aci <= 0 || aci >= 256) return System.Drawing.Color.White;
            if (aci <= 9) { int v = basic[aci]; return System.Drawing.Color.FromArgb((v >> 16) & 255, (v >> 8) & 255, v & 255); }
            if (aci >= 250) { int g = 51 + (aci - 250) * 34; if (aci == 255) g = 255; return System.Drawing.Color.FromArgb(g, g, g); }
            int hueIndex = (aci - 10) / 10, shade = (aci - 10) % 10;
            double hue = hueIndex * 15.0;
            double value = new[] { 1.0, 1.0, 0.8, 0.8, 0.6, 0.6, 0.5, 0.5, 0.3, 0.3 }[shade];
            double sat = shade % 2 == 0 ? 1.0 : 0.5;
            double c = value * sat, x = c * (1 - Math.Abs((hue / 60) % 2 - 1)), m = value - c;
            double r, gg, b;
            if (hue < 60) { r = c; gg = x; b = 0; } else if (hue < 120) { r = x; gg = c; b = 0; } else if (hue < 180) { r = 0; gg = c; b = x; }
            else if (hue < 240) { r = 0; gg = x; b = c; } else if (hue < 300) { r = x; gg = 0; b = c; } else { r = c; gg = 0; b = x; }
            return System.Drawing.Color.FromArgb((int)((r + m) * 255), (int)((gg + m) * 255), (int)((b + m) * 255));
        }

        internal static short NearestAci(int r, int g, int b)
        {
            short best = 7; double bestD = double.MaxValue;
            for (short i = 1; i < 256; i++)
            {
                var c = AciToRgb(i);
                double d = (c.R - r) * (c.R - r) + (c.G - g) * (c.G - g) + (c.B - b) * (c.B - b);
                if (d < bestD) { bestD = d; best = i; }
            }
            return best;
        }
    }
}
