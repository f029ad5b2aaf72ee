// Stand-in for the ZWCAD host: the editing commands the plug-in sends as command lines, on lines and lightweight
// polylines: BREAK (at one point or between two), PEDIT (Join, Close, Open, Reverse), FILLET (a polyline's corners).
using System;
using System.Collections.Generic;
using System.Linq;
using ZwSoft.ZwCAD.ApplicationServices;
using ZwSoft.ZwCAD.DatabaseServices;
using ZwSoft.ZwCAD.Geometry;

namespace ZwcadStandin
{
    internal static class EditCommands
    {
        private const double Fuzz = 1e-6;

        /// <summary>A point answer in WCS ("@" relative to basePoint, given in UCS); false when cancelled or invalid.</summary>
        private static bool AskPoint(Document doc, string prompt, Point3d basePoint, out Point3d ucs)
        {
            ucs = basePoint;
            CommandLine.Prompt(prompt);
            string s = CommandLine.ReadToken(false);
            if (string.IsNullOrEmpty(s)) return false;
            if (!CommandLine.TryPoint(s, basePoint, out ucs)) { Host.WriteLine("Invalid point."); return false; }
            return true;
        }

        /// <summary>BREAK: the object (picked: the pick is the first break point), then the break point(s); "@" for the
        /// second point breaks at the first one.</summary>
        internal static void Break(Document doc)
        {
            if (doc == null) return;
            CommandLine.Prompt("Select object: ");
            string s = CommandLine.ReadToken(false);
            if (string.IsNullOrEmpty(s)) return;
            Point3d picked;
            var e = CommandLine.ParseEntity(doc, s, out picked);
            if (e == null) { Host.WriteLine("Nothing found."); return; }
            Point3d first, second;
            if (s.Contains(","))
            {
                first = doc.Editor.WcsToUcs(picked);
                CommandLine.Prompt("Specify second break point or [First point]: ");
                string t = CommandLine.ReadToken(false);
                if (string.IsNullOrEmpty(t)) return;
                if (t.TrimStart('_').Equals("F", StringComparison.OrdinalIgnoreCase))
                {
                    if (!AskPoint(doc, "Specify first break point: ", first, out first)) return;
                    if (!AskPoint(doc, "Specify second break point: ", first, out second)) return;
                }
                else if (!CommandLine.TryPoint(t, first, out second)) { Host.WriteLine("Invalid point."); return; }
            }
            else
            {
                if (!AskPoint(doc, "Specify first break point: ", Point3d.Origin, out first)) return;
                if (!AskPoint(doc, "Specify second break point: ", first, out second)) return;
            }
            var pl = AsVertices(e);
            // Only lines, arcs and lightweight polylines pass this check in the stub; the real
            // BREAK command also breaks circles, ellipses and splines.
            if (pl == null || pl.Count < 2) { Host.WriteLine("Cannot break that object."); return; }
            bool closed = e is Polyline && ((Polyline)e).closed;
            var work = new List<PVertex>(pl);
            if (closed) work.Add(new PVertex(work[0].Pt, 0, 0, 0));
            double a = Param(work, doc.Editor.UcsToWcs(first)), b = Param(work, doc.Editor.UcsToWcs(second));
            List<List<PVertex>> pieces;
            if (closed)
            {
                // a closed outline opens at the point, or keeps the part from the second point round to the first
                if (Math.Abs(a - b) < Fuzz) pieces = new List<List<PVertex>> { Concat(Piece(work, a, work.Count - 1), Piece(work, 0, a)) };
                else
                {
                    double lo = Math.Min(a, b), hi = Math.Max(a, b);
                    pieces = new List<List<PVertex>> { Concat(Piece(work, hi, work.Count - 1), Piece(work, 0, lo)) };
                }
            }
            else
            {
                double lo = Math.Min(a, b), hi = Math.Max(a, b);
                pieces = new List<List<PVertex>> { Piece(work, 0, lo), Piece(work, hi, work.Count - 1) };
            }
            pieces = pieces.Where(p => p.Count > 1 && Length(p) > Fuzz).ToList();
            if (pieces.Count == 0) { e.Erase(); return; }
            SetVertices(doc.Database, e, pieces[0]);
            if (e is Polyline) ((Polyline)e).closed = false;
            if (pieces.Count > 1)
            {
                var owner = (BlockTableRecord)doc.Database.Get(e.OwnerId);
                var copy = (Entity)e.Clone();
                SetVertices(doc.Database, copy, pieces[1]);
                owner.AppendEntity(copy);
            }
            doc.Database.RaiseObjectModified(e);
        }

        /// <summary>PEDIT: a polyline (a line or arc is turned into one), then options until Enter: Join (the lines, arcs
        /// and open polylines whose ends meet the polyline's ends are added, in any order, and erased), Close, Open,
        /// Reverse.</summary>
        internal static void PEdit(Document doc)
        {
            if (doc == null) return;
            CommandLine.Prompt("Select polyline or [Multiple]: ");
            string s = CommandLine.ReadToken(false);
            if (string.IsNullOrEmpty(s)) return;
            Point3d picked;
            var e = CommandLine.ParseEntity(doc, s, out picked);
            if (e == null) { Host.WriteLine("Nothing found."); return; }
            var pl = e as Polyline;
            if (pl == null)
            {
                var v = AsVertices(e);
                if (v == null) { Host.WriteLine("Object selected is not a polyline."); return; }
                CommandLine.Prompt("Object selected is not a polyline\nDo you want to turn it into one? <Y> ");
                string yn = CommandLine.ReadToken(false);
                if (yn == null || (yn.Length > 0 && !yn.TrimStart('_').StartsWith("Y", StringComparison.OrdinalIgnoreCase))) return;
                pl = new Polyline();
                pl.layer = e.layer; pl.color = e.color; pl.linetype = e.linetype; pl.ltscale = e.ltscale;
                pl.vertices = v;
                var owner = (BlockTableRecord)doc.Database.Get(e.OwnerId);
                owner.AppendEntity(pl);
                e.Erase();
            }
            while (true)
            {
                CommandLine.Prompt("Enter an option [Close/Open/Join/Width/Edit vertex/Fit/Spline/Decurve/Ltype gen/Reverse/Undo]: ");
                string opt = CommandLine.ReadToken(false);
                if (string.IsNullOrEmpty(opt)) return;
                switch (opt.TrimStart('_').ToUpperInvariant())
                {
                    case "C": case "CLOSE": pl.closed = true; break;
                    case "O": case "OPEN": pl.closed = false; break;
                    case "R": case "REVERSE": pl.vertices = Reversed(pl.vertices); break;
                    case "J": case "JOIN":
                        {
                            var picks = new List<ObjectId>();
                            while (true)
                            {
                                CommandLine.Prompt("Select objects: ");
                                var sel = CommandLine.ReadSelection(doc, false);
                                if (sel == null) return;
                                if (sel.Count == 0) break;
                                picks.AddRange(sel);
                            }
                            Host.WriteLine(Join(doc.Database, pl, picks.Distinct().Select(id => (Entity)doc.Database.Get(id))) + " segments added to polyline");
                            break;
                        }
                    // Width, Edit vertex, Fit, Spline, Decurve, Ltype gen and Undo appear in the
                    // prompt but end up here in this stub, as does Multiple at the first prompt,
                    // while the real PEDIT carries them out.
                    default: Host.WriteLine("Invalid option keyword."); break;
                }
                doc.Database.RaiseObjectModified(pl);
            }
        }

        /// <summary>FILLET: Radius sets FILLETRAD; Polyline rounds every corner between two straight segments of a
        /// lightweight polyline with that radius (corners whose segments are too short are left).</summary>
        internal static void Fillet(Document doc)
        {
            if (doc == null) return;
            var db = doc.Database;
            while (true)
            {
                CommandLine.Prompt("Select first object or [Undo/Polyline/Radius/Trim/Multiple]: ");
                string opt = CommandLine.ReadToken(false);
                if (string.IsNullOrEmpty(opt)) return;
                string o = opt.TrimStart('_').ToUpperInvariant();
                if (o == "R" || o == "RADIUS")
                {
                    CommandLine.Prompt("Specify fillet radius <" + Convert.ToDouble(db.sysvars.Get("FILLETRAD")).ToString(System.Globalization.CultureInfo.InvariantCulture) + ">: ");
                    string r = CommandLine.ReadToken(false);
                    if (r == null) return;
                    double rad;
                    if (r.Length > 0)
                    {
                        if (!CommandLine.TryNumber(r, out rad) || rad < 0) { Host.WriteLine("Requires a non-negative distance."); continue; }
                        db.sysvars.Set("FILLETRAD", rad);
                    }
                    continue;
                }
                if (o == "P" || o == "POLYLINE")
                {
                    CommandLine.Prompt("Select 2D polyline: ");
                    string t = CommandLine.ReadToken(false);
                    if (string.IsNullOrEmpty(t)) return;
                    Point3d picked;
                    var pl = CommandLine.ParseEntity(doc, t, out picked) as Polyline;
                    if (pl == null) { Host.WriteLine("Object selected is not a 2D polyline."); return; }
                    int n = FilletCorners(pl, Convert.ToDouble(db.sysvars.Get("FILLETRAD")));
                    db.RaiseObjectModified(pl);
                    Host.WriteLine(n + " lines were filleted");
                    return;
                }
                // Picking two objects to fillet, and the Trim, Multiple and Undo options, end the
                // command here, unlike the real FILLET, which rounds or trims the corner between
                // two selected objects and honours those options.
                Host.WriteLine("Only the Radius and Polyline options are available in the stand-in.");
                return;
            }
        }

        private static int FilletCorners(Polyline pl, double r)
        {
            var v = pl.vertices;
            int count = v.Count, done = 0;
            if (r <= 0 || count < 3) return 0;
            var result = new List<PVertex>();
            for (int i = 0; i < count; i++)
            {
                bool interior = pl.closed || (i > 0 && i < count - 1);
                int prev = (i - 1 + count) % count, next = (i + 1) % count;
                if (interior && v[prev].Bulge == 0 && v[i].Bulge == 0)
                {
                    var a = v[prev].Pt; var c = v[i].Pt; var b = v[next].Pt;
                    double x1 = c.X - a.X, y1 = c.Y - a.Y, x2 = b.X - c.X, y2 = b.Y - c.Y;
                    double l1 = Math.Sqrt(x1 * x1 + y1 * y1), l2 = Math.Sqrt(x2 * x2 + y2 * y2);
                    if (l1 > Fuzz && l2 > Fuzz)
                    {
                        x1 /= l1; y1 /= l1; x2 /= l2; y2 /= l2;
                        double turn = Math.Atan2(x1 * y2 - y1 * x2, x1 * x2 + y1 * y2);
                        double t = r * Math.Tan(Math.Abs(turn) / 2);
                        if (Math.Abs(turn) > 1e-9 && t <= l1 + Fuzz && t <= l2 + Fuzz)
                        {
                            result.Add(new PVertex(new Point2d(c.X - x1 * t, c.Y - y1 * t), Math.Tan(turn / 4), v[i].StartWidth, v[i].EndWidth));
                            result.Add(new PVertex(new Point2d(c.X + x2 * t, c.Y + y2 * t), 0, v[i].StartWidth, v[i].EndWidth));
                            done++;
                            continue;
                        }
                    }
                }
                result.Add(v[i]);
            }
            pl.vertices = result;
            return done;
        }

        private static int Join(Database db, Polyline pl, IEnumerable<Entity> picks)
        {
            if (pl.closed) return 0;
            var rest = picks.Where(x => x != null && !x.erased && x != pl && !(x is Polyline && ((Polyline)x).closed) && AsVertices(x) != null).ToList();
            int added = 0;
            bool joined = true;
            while (joined && rest.Count > 0)
            {
                joined = false;
                foreach (var c in rest.ToList())
                {
                    var v = AsVertices(c);
                    var head = pl.vertices[0].Pt; var tail = pl.vertices[pl.vertices.Count - 1].Pt;
                    var start = v[0].Pt; var end = v[v.Count - 1].Pt;
                    if (Near(tail, end) && !Near(tail, start)) v = Reversed(v);
                    if (Near(tail, v[0].Pt))
                    {
                        var last = pl.vertices[pl.vertices.Count - 1]; last.Bulge = v[0].Bulge;
                        pl.vertices[pl.vertices.Count - 1] = last;
                        pl.vertices.AddRange(v.Skip(1));
                    }
                    else
                    {
                        if (Near(head, start)) v = Reversed(v);
                        if (!Near(head, v[v.Count - 1].Pt)) continue;
                        pl.vertices.InsertRange(0, v.Take(v.Count - 1));
                    }
                    c.Erase();
                    rest.Remove(c);
                    added += Math.Max(1, v.Count - 1);
                    joined = true;
                }
            }
            return added;
        }

        private static bool Near(Point2d a, Point2d b) { return Math.Abs(a.X - b.X) < Fuzz && Math.Abs(a.Y - b.Y) < Fuzz; }

        /// <summary>The vertices of a line, an arc or a lightweight polyline (bulge per segment), else null.</summary>
        private static List<PVertex> AsVertices(Entity e)
        {
            var l = e as Line;
            if (l != null) return new List<PVertex> { new PVertex(new Point2d(l.start.X, l.start.Y), 0, 0, 0), new PVertex(new Point2d(l.end.X, l.end.Y), 0, 0, 0) };
            var a = e as Arc;
            if (a != null)
            {
                var s = a.StartPoint; var t = a.EndPoint;
                return new List<PVertex> { new PVertex(new Point2d(s.X, s.Y), Math.Tan(GeomUtil.Sweep(a.startAngle, a.endAngle) / 4), 0, 0), new PVertex(new Point2d(t.X, t.Y), 0, 0, 0) };
            }
            var p = e as Polyline;
            if (p != null) return new List<PVertex>(p.vertices);
            return null;
        }

        private static void SetVertices(Database db, Entity e, List<PVertex> v)
        {
            var l = e as Line;
            if (l != null) { l.start = new Point3d(v[0].Pt.X, v[0].Pt.Y, l.start.Z); l.end = new Point3d(v[v.Count - 1].Pt.X, v[v.Count - 1].Pt.Y, l.end.Z); return; }
            var p = (Polyline)e;
            p.vertices = v;
        }

        private static List<PVertex> Reversed(List<PVertex> v)
        {
            var r = new List<PVertex>();
            for (int k = v.Count - 1; k >= 0; k--)
            {
                var x = v[k];
                x.Bulge = k > 0 ? -v[k - 1].Bulge : 0;
                r.Add(x);
            }
            return r;
        }

        private static List<PVertex> Concat(List<PVertex> a, List<PVertex> b)
        {
            var r = new List<PVertex>(a);
            if (r.Count > 0 && b.Count > 0) { var last = r[r.Count - 1]; last.Bulge = b[0].Bulge; r[r.Count - 1] = last; r.AddRange(b.Skip(1)); }
            else r.AddRange(b);
            return r;
        }

        private static double Length(List<PVertex> v)
        {
            double s = 0;
            for (int i = 0; i + 1 < v.Count; i++) s += Prim.FromBulge(P3(v[i].Pt), P3(v[i + 1].Pt), v[i].Bulge).Length;
            return s;
        }

        private static Point3d P3(Point2d p) { return new Point3d(p.X, p.Y, 0); }

        /// <summary>The point on the vertex list nearest to p, as segment index plus the fraction along it.</summary>
        private static double Param(List<PVertex> v, Point3d p)
        {
            double best = 0, bd = double.MaxValue;
            for (int i = 0; i + 1 < v.Count; i++)
            {
                var seg = Prim.FromBulge(P3(v[i].Pt), P3(v[i + 1].Pt), v[i].Bulge);
                var c = GeomUtil.ClosestPoint(new[] { seg }, new Point3d(p.X, p.Y, 0));
                double d = c.DistanceTo(new Point3d(p.X, p.Y, 0));
                if (d < bd - Fuzz)
                {
                    bd = d;
                    double f;
                    if (seg.IsArc)
                    {
                        double ang = Math.Atan2(c.Y - seg.Center.Y, c.X - seg.Center.X);
                        f = Math.Abs(seg.Sweep) < 1e-12 ? 0 : GeomUtil.Norm(seg.Sweep >= 0 ? ang - seg.Start : seg.Start - ang) / Math.Abs(seg.Sweep);
                    }
                    else { double len = seg.P0.DistanceTo(seg.P1); f = len < 1e-12 ? 0 : seg.P0.DistanceTo(c) / len; }
                    best = i + Math.Max(0, Math.Min(1, f));
                }
            }
            return best;
        }

        /// <summary>The part of the vertex list between two parameters (segment index plus fraction).</summary>
        private static List<PVertex> Piece(List<PVertex> v, double from, double to)
        {
            var r = new List<PVertex>();
            if (to - from < Fuzz) return r;
            int i0 = (int)Math.Floor(from), i1 = (int)Math.Floor(to);
            double f0 = from - i0, f1 = to - i1;
            if (f0 > 1 - Fuzz) { i0++; f0 = 0; }
            if (f1 < Fuzz && i1 > i0) { i1--; f1 = 1; }
            if (i1 >= v.Count - 1) { i1 = v.Count - 2; f1 = 1; }
            for (int i = i0; i <= i1; i++)
            {
                double a = i == i0 ? f0 : 0, b = i == i1 ? f1 : 1;
                if (b - a < Fuzz && !(i == i0 && i == i1)) continue;
                double sweep = 4 * Math.Atan(v[i].Bulge);
                var p0 = At(v, i, a);
                r.Add(new PVertex(p0, Math.Tan(sweep * (b - a) / 4), 0, 0));
                if (i == i1) r.Add(new PVertex(At(v, i, b), 0, 0, 0));
            }
            return r;
        }

        private static Point2d At(List<PVertex> v, int i, double f)
        {
            var seg = Prim.FromBulge(P3(v[i].Pt), P3(v[i + 1].Pt), v[i].Bulge);
            if (f <= 0) return v[i].Pt;
            if (f >= 1) return v[i + 1].Pt;
            if (!seg.IsArc) return new Point2d(seg.P0.X + (seg.P1.X - seg.P0.X) * f, seg.P0.Y + (seg.P1.Y - seg.P0.Y) * f);
            var q = GeomUtil.OnCircle(seg.Center, seg.Radius, seg.Start + seg.Sweep * f);
            return new Point2d(q.X, q.Y);
        }
    }
}
