// Stand-in for the ZWCAD host: the preview picture of a drawing (Database.ThumbnailBitmap). The CAD stores it in the
// drawing file when it saves; the stand-in's text format keeps none, so it is drawn from the drawing when asked for:
// the lines and arcs of the visible model space entities, fitted into a square, in their colours on black.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using ZwSoft.ZwCAD.DatabaseServices;
using ZwSoft.ZwCAD.Geometry;

namespace ZwcadStandin
{
    internal static class Thumbnail
    {
        internal const int Size = 180;
        private const int Margin = 6;

        internal static Bitmap Render(Database db)
        {
            var drawn = new List<KeyValuePair<Prim, System.Drawing.Color>>();
            var ms = db.Get(db.Id(db.modelSpace)) as BlockTableRecord;
            if (ms != null)
                foreach (var e in ms.Entities())
                {
                    if (!e.visible || e is Viewport) continue;
                    var layer = db.GetByHandle(e.layer) as LayerTableRecord;
                    if (layer != null && (layer.isOff || layer.isFrozen)) continue;
                    var c = e.color == null || e.color.IsByLayer || e.color.IsByBlock ? (layer == null ? null : layer.color) : e.color;
                    var rgb = c == null ? System.Drawing.Color.White : c.ColorValue;
                    foreach (var p in e.Primitives()) drawn.Add(new KeyValuePair<Prim, System.Drawing.Color>(p, rgb));
                }
            var bmp = new Bitmap(Size, Size);
            using (var g = Graphics.FromImage(bmp))
            {
                g.Clear(System.Drawing.Color.Black);
                if (drawn.Count == 0) return bmp;
                var pts = drawn.SelectMany(d => d.Key.Sample(16)).ToList();
                double x0 = pts.Min(p => p.X), x1 = pts.Max(p => p.X), y0 = pts.Min(p => p.Y), y1 = pts.Max(p => p.Y);
                double w = x1 - x0, h = y1 - y0, room = Size - 2 * Margin;
                double s = Math.Max(w, h) > 1e-12 ? room / Math.Max(w, h) : 1;
                double dx = Margin + (room - w * s) / 2, dy = Margin + (room - h * s) / 2;
                Func<Point3d, PointF> at = p => new PointF((float)(dx + (p.X - x0) * s), (float)(Size - dy - (p.Y - y0) * s));
                foreach (var d in drawn)
                    using (var pen = new Pen(d.Value))
                    {
                        var line = d.Key.Sample(d.Key.IsArc ? Math.Max(8, (int)(Math.Abs(d.Key.Sweep) * 12)) : 1).Select(at).ToArray();
                        if (line.Length > 1 && line.Any(q => q != line[0])) g.DrawLines(pen, line);
                        else bmp.SetPixel(Math.Max(0, Math.Min(Size - 1, (int)line[0].X)), Math.Max(0, Math.Min(Size - 1, (int)line[0].Y)), d.Value);
                    }
            }
            return bmp;
        }
    }
}
