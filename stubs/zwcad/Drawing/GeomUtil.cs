// Stand-in for the ZWCAD host: the plane geometry behind entities - segments and arcs, intersections, offsets,
// areas, picking and window tests.
using System;
using System.Collections.Generic;
using System.Linq;
using ZwSoft.ZwCAD.DatabaseServices;
using ZwSoft.ZwCAD.Geometry;

namespace ZwcadStandin
{
    /// <summary>A straight segment or a circular arc in the XY plane (arcs: signed sweep, + = counter-clockwise).</summary>
    internal sealed class Prim
    {
        internal bool IsArc;
        internal Point3d P0, P1;
        internal Point3d Center;
        internal double Radius, Start, Sweep;

        internal double A0 { get { return Sweep >= 0 ? GeomUtil.Norm(Start) : GeomUtil.Norm(Start + Sweep); } }
        internal double A1 { get { return Sweep >= 0 ? GeomUtil.Norm(Start + Sweep) : GeomUtil.Norm(Start); } }

        internal static Prim Seg(Point3d a, Point3d b) { return new Prim { P0 = a, P1 = b }; }

        internal static Prim Arc(Point3d center, double radius, double start, double sweep)
        {
            return new Prim
            {
                IsArc = true, Center = center, Radius = radius, Start = start, Sweep = sweep,
                P0 = GeomUtil.OnCircle(center, radius, start), P1 = GeomUtil.OnCircle(center, radius, start + sweep)
            };
        }

        /// <summary>Counter-clockwise arc from angle a0 to a1 (a full circle when a1 - a0 is 2π).</summary>
        internal static Prim ArcOf(Point3d center, double radius, double a0, double a1)
        {
            double sweep = Math.Abs(a1 - a0 - 2 * Math.PI) < 1e-12 ? 2 * Math.PI : GeomUtil.Sweep(a0, a1);
            return Arc(center, radius, a0, sweep);
        }

        /// <summary>Polyline segment from a to b with bulge = tan(included angle / 4), positive = counter-clockwise.</summary>
        internal static Prim FromBulge(Point3d a, Point3d b, double bulge)
        {
            if (Math.Abs(bulge) < 1e-12 || a.DistanceTo(b) < 1e-12) return Seg(a, b);
            double c = Math.Sqrt((b.X - a.X) * (b.X - a.X) + (b.Y - a.Y) * (b.Y - a.Y));
            double ux = (b.X - a.X) / c, uy = (b.Y - a.Y) / c;
            double f = (1 - bulge * bulge) / (4 * bulge) * c;
            var center = new Point3d((a.X + b.X) / 2 - uy * f, (a.Y + b.Y) / 2 + ux * f, a.Z);
            double radius = center.DistanceTo(a);
            double sweep = 4 * Math.Atan(bulge);
            double start = Math.Atan2(a.Y - center.Y, a.X - center.X);
            var p = Arc(center, radius, start, sweep);
            p.P0 = a; p.P1 = b;
            return p;
        }

        internal double Bulge { get { return IsArc ? Math.Tan(Sweep / 4) : 0; } }
        internal double Length { get { return IsArc ? Radius * Math.Abs(Sweep) : P0.DistanceTo(P1); } }

        internal IEnumerable<Point3d> ExtentPoints()
        {
            yield return P0; yield return P1;
            if (!IsArc) yield break;
            for (int k = 0; k < 4; k++)
            {
                double a = k * Math.PI / 2;
                if (OnArcAngle(a)) yield return GeomUtil.OnCircle(Center, Radius, a);
            }
        }

        internal bool OnArcAngle(double a)
        {
            if (Math.Abs(Sweep) >= 2 * Math.PI - 1e-12) return true;
            double rel = Sweep >= 0 ? GeomUtil.Norm(a - Start) : GeomUtil.Norm(Start - a);
            return rel <= Math.Abs(Sweep) + 1e-12;
        }

        internal Prim Transformed(Matrix3d m)
        {
            if (!IsArc) return Seg(m.Apply(P0), m.Apply(P1));
            var c = m.Apply(Center); var a = m.Apply(P0); var b = m.Apply(P1);
            double sweep = m.Det3() < 0 ? -Sweep : Sweep;
            double r = c.DistanceTo(a);
            var p = Arc(c, r, Math.Atan2(a.Y - c.Y, a.X - c.X), sweep);
            p.P0 = a; p.P1 = Math.Abs(sweep) >= 2 * Math.PI - 1e-12 ? a : b;
            return p;
        }

        internal IEnumerable<Point3d> Sample(int arcSteps)
        {
            if (!IsArc) { yield return P0; yield return P1; yield break; }
            for (int i = 0; i <= arcSteps; i++) yield return GeomUtil.OnCircle(Center, Radius, Start + Sweep * i / arcSteps);
        }
    }

    internal static class GeomUtil
    {
        internal const double Eps = 1e-9;

        internal static double Norm(double a)
        {
            double t = 2 * Math.PI;
            a %= t;
            if (a < 0) a += t;
            if (a >= t - 1e-13) a = 0;
            return a;
        }

        internal static double Sweep(double a0, double a1) { double s = Norm(a1 - a0); return s < 1e-13 ? 2 * Math.PI : s; }

        internal static Point3d OnCircle(Point3d c, double r, double a) { return new Point3d(c.X + r * Math.Cos(a), c.Y + r * Math.Sin(a), c.Z); }

        internal static double PolarAngle(Point3d from, Point3d to) { return Norm(Math.Atan2(to.Y - from.Y, to.X - from.X)); }

        // ---------------- intersections ----------------

        /// <summary>Intersection points of two entities; extension makes lines infinite, arcs full circles and the end
        /// segments of open polylines open-ended.</summary>
        internal static List<Point3d> Intersections(Entity a, Entity b, Intersect mode)
        {
            bool extA = mode == Intersect.ExtendThis || mode == Intersect.ExtendBoth;
            bool extB = mode == Intersect.ExtendArgument || mode == Intersect.ExtendBoth;
            var pa = Extended(a, extA); var pb = Extended(b, extB);
            var result = new List<Point3d>();
            foreach (var x in pa) foreach (var y in pb) foreach (var p in Intersect2(x, y)) AddUnique(result, p);
            return result;
        }

        private sealed class XPrim { public Prim P; public bool ExtStart, ExtEnd; }

        private static List<XPrim> Extended(Entity e, bool ext)
        {
            var prims = e.Primitives().ToList();
            var list = prims.Select(p => new XPrim { P = p }).ToList();
            if (!ext || list.Count == 0) return list;
            var curve = e as Curve;
            if (e is Line) { list[0].ExtStart = list[0].ExtEnd = true; }
            else if (curve != null && !curve.Closed) { list[0].ExtStart = true; list[list.Count - 1].ExtEnd = true; }
            else if (e is Arc) { list[0].ExtStart = list[0].ExtEnd = true; }
            return list;
        }

        private static void AddUnique(List<Point3d> list, Point3d p)
        {
            foreach (var q in list) if (Math.Abs(q.X - p.X) < 1e-8 && Math.Abs(q.Y - p.Y) < 1e-8) return;
            list.Add(p);
        }

        private static IEnumerable<Point3d> Intersect2(XPrim a, XPrim b)
        {
            if (!a.P.IsArc && !b.P.IsArc) return SegSeg(a, b);
            if (!a.P.IsArc) return SegArc(a, b);
            if (!b.P.IsArc) return SegArc(b, a);
            return ArcArc(a, b);
        }

        private static bool InSeg(double t, XPrim s)
        {
            return (s.ExtStart || t >= -Eps) && (s.ExtEnd || t <= 1 + Eps);
        }

        private static bool OnArc(Point3d p, XPrim a)
        {
            if (a.ExtStart || a.ExtEnd) return true;
            return a.P.OnArcAngle(Math.Atan2(p.Y - a.P.Center.Y, p.X - a.P.Center.X));
        }

        private static IEnumerable<Point3d> SegSeg(XPrim a, XPrim b)
        {
            double x1 = a.P.P0.X, y1 = a.P.P0.Y, dx1 = a.P.P1.X - x1, dy1 = a.P.P1.Y - y1;
            double x2 = b.P.P0.X, y2 = b.P.P0.Y, dx2 = b.P.P1.X - x2, dy2 = b.P.P1.Y - y2;
            double den = dx1 * dy2 - dy1 * dx2;
            if (Math.Abs(den) < 1e-15)
            {
                // parallel: collinear overlaps report the shared end points
                var r = new List<Point3d>();
                // a zero-length segment (a point) meets the other only where it lies on it
                bool aPt = dx1 == 0 && dy1 == 0, bPt = dx2 == 0 && dy2 == 0;
                if (aPt || bPt)
                {
                    var pt = aPt ? a.P.P0 : b.P.P0; var seg = aPt ? b : a;
                    double ex = seg.P.P1.X - seg.P.P0.X, ey = seg.P.P1.Y - seg.P.P0.Y;
                    bool on = aPt && bPt ? pt.DistanceTo(b.P.P0) <= Eps : Math.Abs((pt.X - seg.P.P0.X) * ey - (pt.Y - seg.P.P0.Y) * ex) <= Eps * Math.Max(1, Math.Abs(ex) + Math.Abs(ey)) && InSeg(Param(seg.P, pt), seg);
                    if (on) r.Add(pt);
                    return r;
                }
                if (Math.Abs((x2 - x1) * dy1 - (y2 - y1) * dx1) > Eps * Math.Max(1, Math.Abs(dx1) + Math.Abs(dy1))) return r;
                foreach (var p in new[] { b.P.P0, b.P.P1 }) if (InSeg(Param(a.P, p), a)) r.Add(p);
                foreach (var p in new[] { a.P.P0, a.P.P1 }) if (InSeg(Param(b.P, p), b)) r.Add(p);
                return r;
            }
            double t = ((x2 - x1) * dy2 - (y2 - y1) * dx2) / den;
            double u = ((x2 - x1) * dy1 - (y2 - y1) * dx1) / den;
            if (InSeg(t, a) && InSeg(u, b)) return new[] { new Point3d(x1 + t * dx1, y1 + t * dy1, a.P.P0.Z) };
            return new Point3d[0];
        }

        private static double Param(Prim s, Point3d p)
        {
            double dx = s.P1.X - s.P0.X, dy = s.P1.Y - s.P0.Y, l2 = dx * dx + dy * dy;
            return l2 == 0 ? 0 : ((p.X - s.P0.X) * dx + (p.Y - s.P0.Y) * dy) / l2;
        }

        private static IEnumerable<Point3d> SegArc(XPrim s, XPrim a)
        {
            var r = new List<Point3d>();
            double x1 = s.P.P0.X, y1 = s.P.P0.Y, dx = s.P.P1.X - x1, dy = s.P.P1.Y - y1;
            double fx = x1 - a.P.Center.X, fy = y1 - a.P.Center.Y;
            double A = dx * dx + dy * dy, B = 2 * (fx * dx + fy * dy), C = fx * fx + fy * fy - a.P.Radius * a.P.Radius;
            if (A == 0) return r;
            double disc = B * B - 4 * A * C;
            if (disc < -1e-12 * Math.Max(1, B * B)) return r;
            disc = Math.Max(0, disc);
            double sq = Math.Sqrt(disc);
            foreach (double t in disc == 0 ? new[] { -B / (2 * A) } : new[] { (-B - sq) / (2 * A), (-B + sq) / (2 * A) })
            {
                var p = new Point3d(x1 + t * dx, y1 + t * dy, s.P.P0.Z);
                if (InSeg(t, s) && OnArc(p, a)) r.Add(p);
            }
            return r;
        }

        private static IEnumerable<Point3d> ArcArc(XPrim a, XPrim b)
        {
            var r = new List<Point3d>();
            double dx = b.P.Center.X - a.P.Center.X, dy = b.P.Center.Y - a.P.Center.Y, d = Math.Sqrt(dx * dx + dy * dy);
            double r0 = a.P.Radius, r1 = b.P.Radius;
            if (d < 1e-12 || d > r0 + r1 + Eps || d < Math.Abs(r0 - r1) - Eps) return r;
            double x = (d * d + r0 * r0 - r1 * r1) / (2 * d);
            double h = Math.Sqrt(Math.Max(0, r0 * r0 - x * x));
            double mx = a.P.Center.X + x * dx / d, my = a.P.Center.Y + x * dy / d;
            var pts = h < 1e-12 ? new[] { new Point3d(mx, my, a.P.Center.Z) }
                                : new[] { new Point3d(mx - h * dy / d, my + h * dx / d, a.P.Center.Z), new Point3d(mx + h * dy / d, my - h * dx / d, a.P.Center.Z) };
            foreach (var p in pts) if (OnArc(p, a) && OnArc(p, b)) r.Add(p);
            return r;
        }

        // ---------------- offsets ----------------

        /// <summary>Offset copies of a curve: positive distances to the right of its direction.</summary>
        internal static List<Entity> Offset(Curve c, double d)
        {
            var result = new List<Entity>();
            var line = c as Line;
            if (line != null)
            {
                var v = line.StartPoint.GetVectorTo(line.EndPoint);
                var n = new Vector3d(v.Y, -v.X, 0).GetNormal() * d;
                var l = (Line)line.Clone(); l.start = line.start + n; l.end = line.end + n; Copy(c, l); result.Add(l);
                return result;
            }
            var arc = c as Arc;
            if (arc != null)
            {
                double r = arc.radius + d;
                if (r <= 1e-12) throw new ZwSoft.ZwCAD.Runtime.Exception(ZwSoft.ZwCAD.Runtime.ErrorStatus.InvalidInput, "offset larger than the radius");
                var a = (Arc)arc.Clone(); a.radius = r; Copy(c, a); result.Add(a);
                return result;
            }
            var circle = c as Circle;
            if (circle != null)
            {
                double r = circle.radius + d;
                if (r <= 1e-12) throw new ZwSoft.ZwCAD.Runtime.Exception(ZwSoft.ZwCAD.Runtime.ErrorStatus.InvalidInput, "offset larger than the radius");
                var a = (Circle)circle.Clone(); a.radius = r; Copy(c, a); result.Add(a);
                return result;
            }
            var pl = c as Polyline;
            if (pl != null)
            {
                var prims = pl.Primitives().ToList();
                if (prims.Count == 0) return result;
                // This stub always returns a single polyline, keeps one vertex per input segment
                // and, when an offset arc would collapse, keeps it with a radius of 1e-6 instead
                // of dropping it; self-intersecting loops in the result are never trimmed. The
                // host's polyline offset can return several curves and cleans up such loops.
                var off = OffsetChain(prims, d, pl.closed);
                var np = (Polyline)pl.Clone();
                np.vertices = new List<PVertex>();
                for (int i = 0; i < off.Count; i++)
                {
                    var v = pl.vertices[i];
                    np.vertices.Add(new PVertex(new Point2d(off[i].P0.X, off[i].P0.Y), off[i].Bulge, v.StartWidth, v.EndWidth));
                }
                if (!pl.closed)
                {
                    var last = off[off.Count - 1];
                    var v = pl.vertices[pl.vertices.Count - 1];
                    np.vertices.Add(new PVertex(new Point2d(last.P1.X, last.P1.Y), 0, v.StartWidth, v.EndWidth));
                }
                Copy(c, np);
                result.Add(np);
                return result;
            }
            var p2 = c as Polyline2d;
            if (p2 != null)
            {
                var prims = p2.Primitives().ToList();
                var off = OffsetChain(prims, d, p2.closed);
                var np = (Polyline2d)p2.Clone();
                np.points = off.Select(p => p.P0).ToList();
                np.bulges = off.Select(p => p.Bulge).ToList();
                if (!p2.closed) { np.points.Add(off[off.Count - 1].P1); np.bulges.Add(0); }
                Copy(c, np);
                result.Add(np);
                return result;
            }
            // Curves other than lines, arcs, circles and the two polyline types (ellipses and
            // splines, for example) throw NotApplicable in this stub, whereas the host can produce
            // offset curves for them.
            throw new ZwSoft.ZwCAD.Runtime.Exception(ZwSoft.ZwCAD.Runtime.ErrorStatus.NotApplicable, c.GetType().Name + " cannot be offset");
        }

        private static void Copy(Entity from, Entity to) { to.pendingLayer = from.Layer; to.pendingLinetype = from.Linetype; to.layer = 0; to.linetype = 0; to.xdata = null; }

        private static List<Prim> OffsetChain(List<Prim> prims, double d, bool closed)
        {
            var off = new List<Prim>();
            foreach (var p in prims)
            {
                if (!p.IsArc)
                {
                    var v = p.P0.GetVectorTo(p.P1);
                    var n = v.Length < 1e-12 ? new Vector3d(0, 0, 0) : new Vector3d(v.Y, -v.X, 0).GetNormal() * d;
                    off.Add(Prim.Seg(p.P0 + n, p.P1 + n));
                }
                else
                {
                    double r = p.Sweep > 0 ? p.Radius + d : p.Radius - d;
                    if (r <= 1e-12) r = 1e-6;
                    off.Add(Prim.Arc(p.Center, r, p.Start, p.Sweep));
                }
            }
            int n2 = off.Count;
            int joints = closed ? n2 : n2 - 1;
            for (int i = 0; i < joints; i++)
            {
                var a = off[i]; var b = off[(i + 1) % n2];
                Point3d vertex = prims[i].P1;
                var xa = new XPrim { P = a, ExtStart = true, ExtEnd = true };
                var xb = new XPrim { P = b, ExtStart = true, ExtEnd = true };
                var cands = Intersect2(xa, xb).ToList();
                Point3d j;
                if (cands.Count == 0) j = new Point3d((a.P1.X + b.P0.X) / 2, (a.P1.Y + b.P0.Y) / 2, a.P1.Z);
                else j = cands.OrderBy(p => p.DistanceTo(vertex)).First();
                off[i] = WithEnd(a, j);
                off[(i + 1) % n2] = WithStart(off[(i + 1) % n2], j);
            }
            return off;
        }

        private static Prim WithEnd(Prim p, Point3d e)
        {
            if (!p.IsArc) return Prim.Seg(p.P0, e);
            double endA = Math.Atan2(e.Y - p.Center.Y, e.X - p.Center.X);
            double sweep = p.Sweep > 0 ? Norm(endA - p.Start) : -Norm(p.Start - endA);
            var r = Prim.Arc(p.Center, p.Radius, p.Start, sweep); r.P0 = p.P0; r.P1 = e; return r;
        }

        private static Prim WithStart(Prim p, Point3d s)
        {
            if (!p.IsArc) return Prim.Seg(s, p.P1);
            double startA = Math.Atan2(s.Y - p.Center.Y, s.X - p.Center.X);
            double endA = p.Start + p.Sweep;
            double sweep = p.Sweep > 0 ? Norm(endA - startA) : -Norm(startA - endA);
            var r = Prim.Arc(p.Center, p.Radius, startA, sweep); r.P0 = s; r.P1 = p.P1; return r;
        }

        // ---------------- areas, lengths, points ----------------

        internal static double SignedArea(IEnumerable<Prim> prims)
        {
            double a = 0;
            foreach (var p in prims)
            {
                a += (p.P0.X * p.P1.Y - p.P1.X * p.P0.Y) / 2;
                if (p.IsArc) a += p.Radius * p.Radius / 2 * (p.Sweep - Math.Sin(p.Sweep));
            }
            return a;
        }

        internal static double PolygonArea(IList<Point3d> pts)
        {
            double a = 0;
            for (int i = 0; i < pts.Count; i++) { var p = pts[i]; var q = pts[(i + 1) % pts.Count]; a += p.X * q.Y - q.X * p.Y; }
            return a / 2;
        }

        internal static IEnumerable<Point3d> OutlinePoints(Entity e)
        {
            var pts = new List<Point3d>();
            foreach (var p in e.Primitives()) foreach (var q in p.Sample(16)) if (pts.Count == 0 || pts[pts.Count - 1].DistanceTo(q) > 1e-12) pts.Add(q);
            return pts;
        }

        internal static Point3d ClosestPoint(IEnumerable<Prim> prims, Point3d p)
        {
            Point3d best = p; double bd = double.MaxValue;
            foreach (var x in prims)
            {
                Point3d c = Closest(x, p);
                double d = c.DistanceTo(p);
                if (d < bd) { bd = d; best = c; }
            }
            return best;
        }

        internal static Point3d Closest(Prim x, Point3d p)
        {
            if (!x.IsArc)
            {
                double t = Math.Max(0, Math.Min(1, Param(x, p)));
                return new Point3d(x.P0.X + t * (x.P1.X - x.P0.X), x.P0.Y + t * (x.P1.Y - x.P0.Y), x.P0.Z + t * (x.P1.Z - x.P0.Z));
            }
            double a = Math.Atan2(p.Y - x.Center.Y, p.X - x.Center.X);
            if (x.OnArcAngle(a)) return OnCircle(x.Center, x.Radius, a);
            return p.DistanceTo(x.P0) < p.DistanceTo(x.P1) ? x.P0 : x.P1;
        }

        internal static double DistanceAlong(IEnumerable<Prim> prims, Point3d p)
        {
            double along = 0, best = double.MaxValue, result = 0;
            foreach (var x in prims)
            {
                var c = Closest(x, p);
                double d = c.DistanceTo(p);
                if (d < best)
                {
                    best = d;
                    if (!x.IsArc) result = along + x.P0.DistanceTo(c);
                    else
                    {
                        double a = Math.Atan2(c.Y - x.Center.Y, c.X - x.Center.X);
                        double rel = x.Sweep >= 0 ? Norm(a - x.Start) : Norm(x.Start - a);
                        result = along + rel * x.Radius;
                    }
                }
                along += x.Length;
            }
            return result;
        }

        /// <summary>Distance from the point to the entity's outline (or 0 inside its box when it has no outline).</summary>
        internal static double PickDistance(Entity e, Point3d p)
        {
            var prims = e.Primitives().ToList();
            if (prims.Count == 0 || e is DBText || e is MText || e is BlockReference && prims.Count == 0)
            {
                var b = e.BoundsOrNull();
                if (!b.HasValue) return double.MaxValue;
                var x = b.Value;
                double dx = Math.Max(0, Math.Max(x.MinPoint.X - p.X, p.X - x.MaxPoint.X));
                double dy = Math.Max(0, Math.Max(x.MinPoint.Y - p.Y, p.Y - x.MaxPoint.Y));
                return Math.Sqrt(dx * dx + dy * dy);
            }
            return prims.Min(x => { var c = Closest(x, p); return Math.Sqrt((c.X - p.X) * (c.X - p.X) + (c.Y - p.Y) * (c.Y - p.Y)); });
        }

        /// <summary>Window test (entirely inside) or crossing test (inside or touching the rectangle).</summary>
        internal static bool InWindow(Entity e, Point3d c1, Point3d c2, bool crossing)
        {
            double x0 = Math.Min(c1.X, c2.X), x1 = Math.Max(c1.X, c2.X), y0 = Math.Min(c1.Y, c2.Y), y1 = Math.Max(c1.Y, c2.Y);
            var b = e.BoundsOrNull();
            if (!b.HasValue) return false;
            var ext = b.Value;
            bool inside = ext.MinPoint.X >= x0 - Eps && ext.MaxPoint.X <= x1 + Eps && ext.MinPoint.Y >= y0 - Eps && ext.MaxPoint.Y <= y1 + Eps;
            if (inside || !crossing) return inside;
            if (ext.MaxPoint.X < x0 || ext.MinPoint.X > x1 || ext.MaxPoint.Y < y0 || ext.MinPoint.Y > y1) return false;
            var prims = e.Primitives().ToList();
            if (prims.Count == 0) return true;
            var edges = new[]
            {
                Prim.Seg(new Point3d(x0, y0, 0), new Point3d(x1, y0, 0)), Prim.Seg(new Point3d(x1, y0, 0), new Point3d(x1, y1, 0)),
                Prim.Seg(new Point3d(x1, y1, 0), new Point3d(x0, y1, 0)), Prim.Seg(new Point3d(x0, y1, 0), new Point3d(x0, y0, 0)),
            };
            foreach (var p in prims)
            {
                foreach (var q in p.Sample(8)) if (q.X >= x0 && q.X <= x1 && q.Y >= y0 && q.Y <= y1) return true;
                foreach (var edge in edges) if (Intersect2(new XPrim { P = p }, new XPrim { P = edge }).Any()) return true;
            }
            // the window may lie inside a closed outline
            return false;
        }

        internal static bool PointInPolygon(Point3d p, IList<Point3d> poly)
        {
            bool inside = false;
            for (int i = 0, j = poly.Count - 1; i < poly.Count; j = i++)
            {
                if (((poly[i].Y > p.Y) != (poly[j].Y > p.Y)) && (p.X < (poly[j].X - poly[i].X) * (p.Y - poly[i].Y) / (poly[j].Y - poly[i].Y) + poly[i].X)) inside = !inside;
            }
            return inside;
        }

        /// <summary>Polygon tests: window polygon (all inside), crossing polygon (any inside or touching), fence (touching the line).</summary>
        internal static bool InPolygon(Entity e, IList<Point3d> poly, int mode)
        {
            var prims = e.Primitives().ToList();
            var pts = prims.Count > 0 ? prims.SelectMany(p => p.Sample(8)).ToList() : e.ExtentPoints().ToList();
            var edges = new List<Prim>();
            int n = poly.Count;
            int count = mode == 2 ? n - 1 : n;
            for (int i = 0; i < count; i++) edges.Add(Prim.Seg(poly[i], poly[(i + 1) % n]));
            bool touches = prims.Any(p => edges.Any(edge => Intersect2(new XPrim { P = p }, new XPrim { P = edge }).Any()));
            if (mode == 2) return touches;
            if (mode == 6) return pts.Count > 0 && pts.All(p => PointInPolygon(p, poly)) && !touches;
            return touches || pts.Any(p => PointInPolygon(p, poly));
        }
    }
}
