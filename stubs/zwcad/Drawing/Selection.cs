// Stand-in for the ZWCAD host: selecting entities (all, current space, last, window/crossing, pick, polygon, DXF
// filters as SSGET takes them) and tracing a boundary around a point (BOUNDARY / Editor.TraceBoundary).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using ZwSoft.ZwCAD.DatabaseServices;
using ZwSoft.ZwCAD.EditorInput;
using ZwSoft.ZwCAD.Geometry;

namespace ZwcadStandin
{
    /// <summary>
    /// Finds entity ids in the drawing's current space block record (the layouts' blocks for
    /// AllEntities) by window, polygon, pick distance or last entity, and narrows them with
    /// DXF-style filters evaluated recursively over the -4 grouping markers. Boundary.Trace
    /// collects the curves of the current space that are not on frozen layers, splits them where
    /// they cross, and joins coinciding end points into nodes linked by forward and reversed edges.
    /// From the first edge hit by a ray from the seed point towards +X, it walks along the sharpest
    /// turn at each node. It returns the first closed loop that is counter-clockwise and contains
    /// the seed, or null.
    /// </summary>
    internal static class Selection
    {
        private static IEnumerable<Entity> SpaceEntities(Database db, long btr)
        {
            var b = db.GetByHandle(btr) as BlockTableRecord;
            return b == null ? Enumerable.Empty<Entity>() : b.Entities();
        }

        /// <summary>Every entity of model space and of all layouts.</summary>
        internal static IEnumerable<ObjectId> AllEntities(Database db)
        {
            var ids = new List<ObjectId>();
            foreach (var l in DrawingModel.Layouts(db)) ids.AddRange(SpaceEntities(db, l.block).Select(e => e.Id));
            return ids;
        }

        internal static List<ObjectId> CurrentSpace(Database db, bool thawedOnly)
        {
            return SpaceEntities(db, db.CurrentSpaceId.h)
                .Where(e => !thawedOnly || e.LayerRecord == null || !e.LayerRecord.isFrozen)
                .Select(e => e.Id).ToList();
        }

        internal static ObjectId Last(Database db)
        {
            var b = db.GetByHandle(db.CurrentSpaceId.h) as BlockTableRecord;
            if (b == null) return ObjectId.Null;
            var e = b.Entities().LastOrDefault(x => !(x is Viewport));
            return e == null ? ObjectId.Null : e.Id;
        }

        internal static IEnumerable<ObjectId> Window(Database db, Point3d a, Point3d b, bool crossing)
        {
            return SpaceEntities(db, db.CurrentSpaceId.h).Where(e => GeomUtil.InWindow(e, a, b, crossing)).Select(e => e.Id).ToList();
        }

        internal static double PickTolerance(Database db)
        {
            double size = Convert.ToDouble(db.sysvars.Get("VIEWSIZE"));
            double box = Convert.ToDouble(db.sysvars.Get("PICKBOX"));
            return Math.Max(1e-6, box * size / 700.0);
        }

        /// <summary>With group selection on (PICKSTYLE 1 or 3) the members of the selectable groups of a picked entity.</summary>
        internal static IEnumerable<ObjectId> WithGroups(Database db, ObjectId picked)
        {
            var ids = new List<ObjectId> { picked };
            if ((Convert.ToInt32(db.sysvars.Get("PICKSTYLE")) & 1) == 0) return ids;
            foreach (var g in db.objects.Values.OfType<ZwSoft.ZwCAD.DatabaseServices.Group>().Where(g => !g.erased && g.selectable && g.items.Contains(picked.h)).ToList())
                ids.AddRange(g.Live().Select(e => e.Id).Where(id => !ids.Contains(id)));
            return ids;
        }

        /// <summary>The entity nearest to the point within the pick box (topmost = last drawn on ties).</summary>
        internal static ObjectId AtPoint(Database db, Point3d p)
        {
            double tol = PickTolerance(db);
            Entity best = null; double bd = double.MaxValue;
            foreach (var e in SpaceEntities(db, db.CurrentSpaceId.h))
            {
                if (e.LayerRecord != null && (e.LayerRecord.isFrozen || e.LayerRecord.isOff)) continue;
                double d = GeomUtil.PickDistance(e, p);
                if (d <= tol && d <= bd) { bd = d; best = e; }
            }
            return best == null ? ObjectId.Null : best.Id;
        }

        internal static IEnumerable<ObjectId> Polygon(Database db, IList<Point3d> pts, int mode)
        {
            return SpaceEntities(db, db.CurrentSpaceId.h).Where(e => GeomUtil.InPolygon(e, pts, mode)).Select(e => e.Id).ToList();
        }

        // ---------------- filters ----------------

        internal static IEnumerable<ObjectId> Filter(Database db, IEnumerable<ObjectId> ids, SelectionFilter filter)
        {
            if (filter == null) return ids.ToList();
            var f = filter.Values;
            return ids.Where(id => { var e = id.Target as Entity; return e != null && Eval(e, f); }).ToList();
        }

        internal static IEnumerable<ObjectId> FilterCom(Database db, IEnumerable<ObjectId> ids, object types, object values)
        {
            if (ZWCAD.V.Missing(types) || ZWCAD.V.Missing(values)) return ids.ToList();
            var t = ((Array)types).Cast<object>().Select(x => Convert.ToInt32(x, CultureInfo.InvariantCulture)).ToArray();
            var v = ((Array)values).Cast<object>().ToArray();
            if (t.Length != v.Length) throw ZWCAD.V.Err("filter types and values differ in length");
            var f = t.Select((c, i) => new TypedValue(c, v[i])).ToArray();
            return Filter(db, ids, new SelectionFilter(f));
        }

        /// <summary>All conditions must hold; -4 "&lt;OR" ... "OR&gt;", "&lt;AND" ... "AND&gt;", "&lt;NOT" ... "NOT&gt;" group them.</summary>
        private static bool Eval(Entity e, TypedValue[] f)
        {
            int i = 0;
            return EvalList(e, f, ref i, "AND", null);
        }

        private static bool EvalList(Entity e, TypedValue[] f, ref int i, string op, string end)
        {
            var results = new List<bool>();
            while (i < f.Length)
            {
                var tv = f[i];
                if (tv.TypeCode == -4)
                {
                    string s = Convert.ToString(tv.Value).Trim().ToUpperInvariant();
                    i++;
                    if (s.EndsWith(">")) { if (end != null && s.StartsWith(end)) break; continue; }
                    string inner = s.TrimStart('<');
                    results.Add(EvalList(e, f, ref i, inner, inner));
                    continue;
                }
                results.Add(Match(e, tv));
                i++;
            }
            switch (op)
            {
                case "OR": return results.Any(x => x);
                case "NOT": return !results.All(x => x);
                case "XOR": return results.Count(x => x) == 1;
                default: return results.All(x => x);
            }
        }

        private static bool Match(Entity e, TypedValue tv)
        {
            string val = Convert.ToString(tv.Value, CultureInfo.InvariantCulture);
            switch ((int)tv.TypeCode)
            {
                case 0: return WcMatch(ZwSoft.ZwCAD.Runtime.RXObject.GetClass(e.GetType()).DxfName, val);
                case 2: return e is BlockReference && WcMatch(((BlockReference)e).Name, val);
                case 8: return WcMatch(e.Layer, val);
                case 6: return WcMatch(e.Linetype, val);
                case 62: return e.color.ColorIndex == Convert.ToInt32(tv.Value, CultureInfo.InvariantCulture);
                case 60: return (e.visible ? 0 : 1) == Convert.ToInt32(tv.Value, CultureInfo.InvariantCulture);
                case 67:
                    {
                        var b = e.db.Get(e.ownerId) as BlockTableRecord;
                        bool paper = b != null && b.name.StartsWith(BlockTableRecord.PaperSpace, StringComparison.OrdinalIgnoreCase);
                        return (paper ? 1 : 0) == Convert.ToInt32(tv.Value, CultureInfo.InvariantCulture);
                    }
                case 410:
                    {
                        var b = e.db.Get(e.ownerId) as BlockTableRecord;
                        var l = b == null ? null : e.db.GetByHandle(b.layout) as Layout;
                        return l != null && WcMatch(l.name, val);
                    }
                case 1: return (e is DBText && WcMatch(((DBText)e).text, val)) || (e is MText && WcMatch(((MText)e).contents, val));
                case 1001: return e.GetXDataForApplication(val) != null;
                default: return true;
            }
        }

        /// <summary>Wildcard match as the host's WCMATCH: * ? # @ . ~ (not) [..] and comma-separated alternatives, ignoring case.</summary>
        internal static bool WcMatch(string s, string pattern)
        {
            if (pattern == null) return true;
            s = s ?? "";
            foreach (var alt in pattern.Split(','))
            {
                string p = alt;
                bool neg = p.StartsWith("~");
                if (neg) p = p.Substring(1);
                var sb = new System.Text.StringBuilder("^");
                for (int i = 0; i < p.Length; i++)
                {
                    char c = p[i];
                    switch (c)
                    {
                        case '*': sb.Append(".*"); break;
                        case '?': sb.Append('.'); break;
                        case '#': sb.Append("[0-9]"); break;
                        case '@': sb.Append("[A-Za-z]"); break;
                        case '.': sb.Append("[^A-Za-z0-9]"); break;
                        case '`': if (i + 1 < p.Length) sb.Append(Regex.Escape(p[++i].ToString())); break;
                        case '[': { int j = p.IndexOf(']', i); if (j > i) { sb.Append(p.Substring(i, j - i + 1).Replace("[~", "[^")); i = j; } else sb.Append("\\["); break; }
                        default: sb.Append(Regex.Escape(c.ToString())); break;
                    }
                }
                sb.Append('$');
                bool m = Regex.IsMatch(s, sb.ToString(), RegexOptions.IgnoreCase);
                if (m != neg) return true;
            }
            return false;
        }
    }

    /// <summary>Finds the closed outline around a point formed by lines, arcs, circles and polylines of the current space.</summary>
    internal static class Boundary
    {
        private sealed class Node { public Point3d P; public List<Edge> Out = new List<Edge>(); }
        private sealed class Edge
        {
            public Node From, To; public Prim Geom; public bool Used;
            public double StartDir, EndDir; // tangent directions leaving From / arriving at To
        }

        internal static Polyline Trace(Database db, Point3d seed)
        {
            var prims = new List<Prim>();
            foreach (ObjectId id in Selection.CurrentSpace(db, true))
            {
                var e = (Entity)db.Get(id);
                if (e is Curve && !(e is Viewport)) prims.AddRange(e.Primitives().Where(p => p.Length > 1e-9));
            }
            if (prims.Count == 0) return null;

            // split every primitive at the intersections with the others
            var pieces = new List<Prim>();
            for (int i = 0; i < prims.Count; i++)
            {
                var cuts = new List<Point3d> { prims[i].P0, prims[i].P1 };
                for (int j = 0; j < prims.Count; j++)
                {
                    if (i == j) continue;
                    foreach (var p in Intersections(prims[i], prims[j])) cuts.Add(p);
                }
                pieces.AddRange(Split(prims[i], cuts));
            }

            var nodes = new List<Node>();
            Func<Point3d, Node> node = p =>
            {
                foreach (var n in nodes) if (Math.Abs(n.P.X - p.X) < 1e-7 && Math.Abs(n.P.Y - p.Y) < 1e-7) return n;
                var nn = new Node { P = p }; nodes.Add(nn); return nn;
            };
            foreach (var pc in pieces)
            {
                var a = node(pc.P0); var b = node(pc.P1);
                if (ReferenceEquals(a, b) && !pc.IsArc) continue;
                var fwd = new Edge { From = a, To = b, Geom = pc };
                var rev = new Edge { From = b, To = a, Geom = Reverse(pc) };
                SetDirs(fwd); SetDirs(rev);
                a.Out.Add(fwd); b.Out.Add(rev);
            }

            // the edge hit first by a ray from the seed point towards +X
            Edge start = null; double bestX = double.MaxValue;
            foreach (var n in nodes)
                foreach (var e in n.Out)
                    foreach (var x in RayHits(e.Geom, seed))
                        if (x > seed.X && x < bestX) { bestX = x; start = e; }
            if (start == null) return null;

            // walk so that the seed stays on the left (counter-clockwise outline)
            foreach (var first in new[] { start, Twin(start) })
            {
                var loop = Walk(first);
                if (loop == null) continue;
                var pl = new Polyline();
                int k = 0;
                foreach (var e in loop) pl.AddVertexAt(k++, new Point2d(e.Geom.P0.X, e.Geom.P0.Y), e.Geom.Bulge, 0, 0);
                pl.Closed = true;
                if (GeomUtil.SignedArea(pl.Primitives()) > 0 && GeomUtil.PointInPolygon(seed, GeomUtil.OutlinePoints(pl).ToList()))
                    return pl;
            }
            return null;
        }

        private static Edge Twin(Edge e) { return e.To.Out.FirstOrDefault(x => ReferenceEquals(x.To, e.From) && Math.Abs(x.Geom.Length - e.Geom.Length) < 1e-9); }

        private static List<Edge> Walk(Edge first)
        {
            var loop = new List<Edge>();
            var e = first;
            for (int guard = 0; guard < 10000; guard++)
            {
                loop.Add(e);
                var back = GeomUtil.Norm(e.EndDir + Math.PI);
                Edge next = null; double bestTurn = double.MaxValue;
                foreach (var o in e.To.Out)
                {
                    if (ReferenceEquals(o.Geom, e.Geom)) continue;
                    if (ReferenceEquals(o.To, e.From) && Math.Abs(o.Geom.Length - e.Geom.Length) < 1e-9 && e.To.Out.Count > 1) continue;
                    // clockwise angle from the reversed arriving direction: the sharpest left turn
                    double cw = GeomUtil.Norm(back - o.StartDir);
                    if (cw < 1e-12) cw = 2 * Math.PI;
                    if (cw < bestTurn) { bestTurn = cw; next = o; }
                }
                if (next == null) return null;
                if (ReferenceEquals(next, first)) return loop;
                if (loop.Contains(next)) return null;
                e = next;
            }
            return null;
        }

        private static void SetDirs(Edge e)
        {
            var g = e.Geom;
            if (!g.IsArc) { e.StartDir = e.EndDir = GeomUtil.PolarAngle(g.P0, g.P1); return; }
            double s = g.Sweep >= 0 ? 1 : -1;
            e.StartDir = GeomUtil.Norm(g.Start + s * Math.PI / 2);
            e.EndDir = GeomUtil.Norm(g.Start + g.Sweep + s * Math.PI / 2);
        }

        private static Prim Reverse(Prim p)
        {
            if (!p.IsArc) return Prim.Seg(p.P1, p.P0);
            var r = Prim.Arc(p.Center, p.Radius, p.Start + p.Sweep, -p.Sweep);
            r.P0 = p.P1; r.P1 = p.P0;
            return r;
        }

        private static IEnumerable<Point3d> Intersections(Prim a, Prim b)
        {
            var ea = Wrap(a); var eb = Wrap(b);
            return GeomUtil.Intersections(ea, eb, Intersect.OnBothOperands);
        }

        private static Entity Wrap(Prim p)
        {
            if (!p.IsArc) return new Line(p.P0, p.P1);
            if (Math.Abs(p.Sweep) >= 2 * Math.PI - 1e-12) return new Circle(p.Center, Vector3d.ZAxis, p.Radius);
            return new Arc(p.Center, p.Radius, p.A0, p.A1);
        }

        private static IEnumerable<Prim> Split(Prim p, List<Point3d> cuts)
        {
            if (!p.IsArc)
            {
                var d = p.P0.GetVectorTo(p.P1); double l2 = d.DotProduct(d);
                var ts = cuts.Select(c => p.P0.GetVectorTo(c).DotProduct(d) / l2).Where(t => t > -1e-9 && t < 1 + 1e-9).Select(t => Math.Max(0, Math.Min(1, t))).Distinct().OrderBy(t => t).ToList();
                var res = new List<Prim>();
                for (int i = 0; i + 1 < ts.Count; i++)
                {
                    if (ts[i + 1] - ts[i] < 1e-9) continue;
                    res.Add(Prim.Seg(p.P0 + d * ts[i], p.P0 + d * ts[i + 1]));
                }
                return res;
            }
            bool full = Math.Abs(p.Sweep) >= 2 * Math.PI - 1e-12;
            var rel = cuts.Select(c => { double a = Math.Atan2(c.Y - p.Center.Y, c.X - p.Center.X); return p.Sweep >= 0 ? GeomUtil.Norm(a - p.Start) : GeomUtil.Norm(p.Start - a); })
                          .Where(r => r <= Math.Abs(p.Sweep) + 1e-9).Select(r => Math.Min(r, Math.Abs(p.Sweep))).ToList();
            rel.Add(0); rel.Add(Math.Abs(p.Sweep));
            rel = rel.Distinct().OrderBy(r => r).ToList();
            var result = new List<Prim>();
            double sgn = p.Sweep >= 0 ? 1 : -1;
            for (int i = 0; i + 1 < rel.Count; i++)
            {
                if (rel[i + 1] - rel[i] < 1e-9) continue;
                result.Add(Prim.Arc(p.Center, p.Radius, p.Start + sgn * rel[i], sgn * (rel[i + 1] - rel[i])));
            }
            if (full && result.Count == 1)
            {
                // a lone circle: two halves so that the walk has nodes
                var h = result[0];
                result.Clear();
                result.Add(Prim.Arc(p.Center, p.Radius, p.Start, sgn * Math.PI));
                result.Add(Prim.Arc(p.Center, p.Radius, p.Start + sgn * Math.PI, sgn * Math.PI));
            }
            return result;
        }

        /// <summary>X coordinates where the horizontal line through the seed meets the piece.</summary>
        private static IEnumerable<double> RayHits(Prim g, Point3d seed)
        {
            if (!g.IsArc)
            {
                double y0 = g.P0.Y, y1 = g.P1.Y;
                if ((y0 > seed.Y) == (y1 > seed.Y) || Math.Abs(y1 - y0) < 1e-15) yield break;
                double t = (seed.Y - y0) / (y1 - y0);
                yield return g.P0.X + t * (g.P1.X - g.P0.X);
                yield break;
            }
            double dy = seed.Y - g.Center.Y;
            if (Math.Abs(dy) > g.Radius) yield break;
            double dx = Math.Sqrt(g.Radius * g.Radius - dy * dy);
            foreach (var x in new[] { g.Center.X - dx, g.Center.X + dx })
                if (g.OnArcAngle(Math.Atan2(dy, x - g.Center.X))) yield return x;
        }
    }
}
