// Stand-in for the ZWCAD host API: ZwSoft.ZwCAD.DatabaseServices entities (lines, arcs, polylines, texts, block
// references, attributes, dimensions, viewports, hatches, tables, multileaders) with real geometry.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using ZwSoft.ZwCAD.Colors;
using ZwSoft.ZwCAD.Geometry;
using ZwSoft.ZwCAD.Runtime;
using ZwcadStandin;

namespace ZwSoft.ZwCAD.DatabaseServices
{
    public enum Intersect { OnBothOperands = 0, ExtendThis = 1, ExtendArgument = 2, ExtendBoth = 3 }

    public abstract class Entity : DBObject
    {
        internal long layer;
        internal string pendingLayer;
        internal Color color = Color.FromColorIndex(ColorMethod.ByLayer, 256);
        internal long linetype;
        internal string pendingLinetype;
        internal double ltscale = 1;
        internal bool visible = true;
        internal LineWeight lineWeight = LineWeight.ByLayer;
        internal string material = "ByLayer";
        [NonCopied] internal bool highlighted;

        protected Entity() { }

        private static Database WorkingDb { get { return HostApplicationServices.WorkingDatabase; } }

        internal LayerTableRecord LayerRecord { get { return db == null || layer == 0 ? null : db.GetByHandle(layer) as LayerTableRecord; } }

        public string Layer
        {
            get { var r = LayerRecord; return r != null ? r.Name : (pendingLayer ?? "0"); }
            set
            {
                var d = db ?? WorkingDb;
                if (d == null) { pendingLayer = value; return; }
                var rec = ((LayerTable)d.Get(d.LayerTableId)).Find(value) as LayerTableRecord;
                if (rec == null) throw new Runtime.Exception(ErrorStatus.KeyNotFound, "layer " + value);
                if (db != null) layer = rec.handle; else pendingLayer = rec.Name;
            }
        }
        public ObjectId LayerId
        {
            get { return db == null ? ObjectId.Null : db.Id(layer); }
            set { var rec = value.db == null ? null : value.db.Get(value) as LayerTableRecord; if (rec == null) throw new Runtime.Exception(ErrorStatus.InvalidInput); if (db == null || db == value.db) { layer = value.h; pendingLayer = rec.Name; if (db != null) pendingLayer = null; } }
        }

        public Color Color { get { return color; } set { color = value ?? Color.FromColorIndex(ColorMethod.ByLayer, 256); } }
        public int ColorIndex { get { return color.ColorIndex; } set { color = Color.FromColorIndex(ColorMethod.ByAci, (short)value); } }
        /// <summary>The colour shown: the layer's colour for ByLayer.</summary>
        internal short EffectiveColorIndex { get { if (color.IsByLayer) { var l = LayerRecord; return l == null ? (short)7 : l.color.ColorIndex; } return color.ColorIndex; } }

        internal LinetypeTableRecord LinetypeRecord { get { return db == null || linetype == 0 ? null : db.GetByHandle(linetype) as LinetypeTableRecord; } }
        public string Linetype
        {
            get { var r = LinetypeRecord; return r != null ? r.Name : (pendingLinetype ?? "ByLayer"); }
            set
            {
                var d = db ?? WorkingDb;
                if (d == null) { pendingLinetype = value; return; }
                var rec = ((LinetypeTable)d.Get(d.LinetypeTableId)).Find(value);
                if (rec == null) throw new Runtime.Exception(ErrorStatus.KeyNotFound, "linetype " + value);
                if (db != null) linetype = rec.handle; else pendingLinetype = rec.Name;
            }
        }
        public ObjectId LinetypeId
        {
            get { return db == null ? ObjectId.Null : db.Id(linetype); }
            set { if (db == null || db == value.db) { linetype = value.h; } }
        }
        public double LinetypeScale { get { return ltscale; } set { ltscale = value; } }
        public bool Visible { get { return visible; } set { visible = value; } }
        public LineWeight LineWeight { get { return lineWeight; } set { lineWeight = value; } }
        public string Material { get { return material; } set { material = value; } }
        public ObjectId BlockId { get { return ownerId; } }
        public string BlockName { get { var b = db == null ? null : db.Get(ownerId) as BlockTableRecord; return b == null ? "" : b.Name; } }
        public bool IsHighlighted { get { return highlighted; } }

        internal bool OnLockedLayer() { var l = LayerRecord; return l != null && l.isLocked; }

        /// <summary>Layer, colour, linetype and linetype scale from the drawing's current settings.</summary>
        public void SetDatabaseDefaults() { SetDefaultsFrom(db ?? WorkingDb, true); }
        public void SetDatabaseDefaults(Database database) { SetDefaultsFrom(database, true); }

        internal void SetDefaultsFrom(Database d, bool explicitCall)
        {
            if (d == null) return;
            var cl = d.GetByHandle(d.clayer) as LayerTableRecord;
            if (db == d) { layer = d.clayer; pendingLayer = null; }
            else { pendingLayer = cl == null ? "0" : cl.Name; }
            color = Color.FromColorIndex(ColorMethod.ByLayer, 256);
            linetype = 0; pendingLinetype = null;
            var celtype = d.GetByHandle(d.celtype) as LinetypeTableRecord;
            if (celtype != null) { if (db == d) linetype = celtype.handle; else pendingLinetype = celtype.Name; }
            ltscale = Convert.ToDouble(d.sysvars.Get("CELTSCALE"));
        }

        internal override void OnAddedToDatabase()
        {
            var lt = (LayerTable)db.Get(db.LayerTableId);
            if (pendingLayer != null)
            {
                var rec = lt == null ? null : lt.Find(pendingLayer);
                layer = rec != null ? rec.handle : (lt == null ? 0 : lt.Find("0").handle);
                pendingLayer = null;
            }
            else if (layer == 0 || db.GetByHandle(layer) == null) layer = db.clayer;
            var ltt = db.Get(db.LinetypeTableId) as LinetypeTable;
            if (pendingLinetype != null)
            {
                var rec = ltt == null ? null : ltt.Find(pendingLinetype);
                linetype = rec != null ? rec.handle : 0;
                pendingLinetype = null;
            }
            if ((linetype == 0 || db.GetByHandle(linetype) == null) && ltt != null)
            {
                var bl = ltt.Find("ByLayer");
                linetype = bl == null ? 0 : bl.handle;
            }
        }

        internal virtual void OnAppended(BlockTableRecord owner) { }

        /// <summary>A copy going into another drawing refers to layers, linetypes, blocks and styles by name.</summary>
        internal virtual void PrepareForOtherDatabase(Entity source)
        {
            pendingLayer = source.Layer; pendingLinetype = source.Linetype; layer = 0; linetype = 0;
        }

        // ---- geometry ----
        /// <summary>Points whose bounding box is the entity's extents (world coordinates).</summary>
        internal abstract IEnumerable<Point3d> ExtentPoints();
        /// <summary>Moves/rotates/scales/mirrors the geometry.</summary>
        internal abstract void Transform(Matrix3d m);
        /// <summary>Straight segments and arcs of the entity in the XY plane (for intersections, picking, selection).</summary>
        internal virtual IEnumerable<Prim> Primitives() { return Enumerable.Empty<Prim>(); }

        internal Extents3d? BoundsOrNull()
        {
            var e = new Extents3d();
            foreach (var p in ExtentPoints()) e.AddPoint(p);
            return e.IsValid ? e : (Extents3d?)null;
        }

        public Extents3d GeometricExtents
        {
            get
            {
                var b = BoundsOrNull();
                if (!b.HasValue) throw new Runtime.Exception(ErrorStatus.InvalidInput, "eNullExtents");
                return b.Value;
            }
        }

        public Extents3d? Bounds { get { return BoundsOrNull(); } }

        public void TransformBy(Matrix3d transform) { Transform(transform); }

        public Entity GetTransformedCopy(Matrix3d transform)
        {
            var c = (Entity)Clone();
            c.Transform(transform);
            return c;
        }

        public void Highlight() { highlighted = true; }
        public void Highlight(FullSubentityPath subId, bool highlightAll) { highlighted = true; }
        public void Unhighlight() { highlighted = false; }
        public void Unhighlight(FullSubentityPath subId, bool highlightAll) { highlighted = false; }
        /// <summary>
        /// Draw does nothing in this stub, while ZWCAD draws the entity's graphics to the display.
        /// </summary>
        public void Draw() { }
        /// <summary>
        /// The flag is ignored and nothing is recorded here, while the host marks the entity's
        /// graphics as modified.
        /// </summary>
        public void RecordGraphicsModified(bool setModified) { }

        /// <summary>
        /// Both graphic system markers are ignored, and the overloads below pass zero.
        /// Intersections come only from the XY-plane primitives that Primitives returns. An entity
        /// that keeps the empty default yields no points, while ZWCAD intersects its real geometry.
        /// </summary>
        public void IntersectWith(Entity entityPointer, Intersect intersectType, Point3dCollection points, IntPtr thisGraphicSystemMarker, IntPtr otherGraphicSystemMarker)
        {
            foreach (var p in GeomUtil.Intersections(this, entityPointer, intersectType)) points.Add(p);
        }
        public void IntersectWith(Entity entityPointer, Intersect intersectType, Point3dCollection points, long thisGraphicSystemMarker, long otherGraphicSystemMarker)
        {
            IntersectWith(entityPointer, intersectType, points, IntPtr.Zero, IntPtr.Zero);
        }
        public void IntersectWith(Entity entityPointer, Intersect intersectType, Point3dCollection points, int thisGraphicSystemMarker, int otherGraphicSystemMarker)
        {
            IntersectWith(entityPointer, intersectType, points, IntPtr.Zero, IntPtr.Zero);
        }

        /// <summary>Explodes block references into their transformed entities, polylines into lines and arcs.</summary>
        public virtual void Explode(DBObjectCollection entitySet)
        {
            throw new Runtime.Exception(ErrorStatus.NotApplicable, GetType().Name + " cannot be exploded");
        }

        internal override void SaveFields(RecordWriter w)
        {
            w.Str("layer", Layer); w.Color("color", color); w.Str("linetype", Linetype); w.D("ltscale", ltscale);
            if (!visible) w.Bool("visible", false);
            if (lineWeight != LineWeight.ByLayer) w.Int("lineweight", (int)lineWeight);
        }
        internal override void LoadFields(RecordReader r)
        {
            pendingLayer = r.Str("layer", "0"); color = r.Color("color", 256); pendingLinetype = r.Str("linetype", "ByLayer");
            ltscale = r.D("ltscale", 1); visible = r.Bool("visible", true); lineWeight = (LineWeight)r.Int("lineweight", -1);
        }
    }

    public abstract class Curve : Entity
    {
        public virtual Point3d StartPoint { get { return Point3d.Origin; } set { } }
        public virtual Point3d EndPoint { get { return Point3d.Origin; } set { } }
        public virtual bool Closed { get { return false; } set { } }
        public bool IsPeriodic { get { return Closed; } }
        public virtual double Area { get { return 0; } }
        internal virtual double CurveLength { get { return Primitives().Sum(p => p.Length); } }
        /// <summary>
        /// The parameter is mapped to distance by simple proportion over the whole curve length.
        /// For a polyline with segments 1 and 9 long, parameter 1 gives 5 here, while ZWCAD gives
        /// 1, since each vertex is one parameter step. An arc also has EndParam 1 here, while in
        /// ZWCAD its parameters are angles.
        /// </summary>
        public double GetDistanceAtParameter(double param) { return CurveLength * param / Math.Max(1e-12, EndParam); }
        public virtual double EndParam { get { return 1; } }
        public double StartParam { get { return 0; } }
        public double GetDistAtPoint(Point3d point) { return GeomUtil.DistanceAlong(Primitives(), point); }
        /// <summary>
        /// The extend flag is ignored, so the nearest point always lies on the curve as it is.
        /// ZWCAD extends the curve when the flag is true.
        /// </summary>
        public Point3d GetClosestPointTo(Point3d givenPoint, bool extend) { return GeomUtil.ClosestPoint(Primitives(), givenPoint); }

        /// <summary>Offset copies: positive distances to the right of the curve's direction (outside for a
        /// counter-clockwise closed curve, a larger radius for circles and arcs).</summary>
        public virtual DBObjectCollection GetOffsetCurves(double offsetDist)
        {
            var c = new DBObjectCollection();
            foreach (var e in GeomUtil.Offset(this, offsetDist)) c.Add(e);
            return c;
        }
    }

    public sealed class Line : Curve
    {
        internal Point3d start, end;
        internal Vector3d normal = Vector3d.ZAxis;
        public Line() { }
        public Line(Point3d pointer1, Point3d pointer2) { start = pointer1; end = pointer2; }
        public override Point3d StartPoint { get { return start; } set { start = value; } }
        public override Point3d EndPoint { get { return end; } set { end = value; } }
        public Vector3d Delta { get { return start.GetVectorTo(end); } }
        public double Length { get { return start.DistanceTo(end); } }
        /// <summary>Angle of the line in the XY plane, 0..2π.</summary>
        public double Angle { get { return new Vector2d(end.X - start.X, end.Y - start.Y).Angle; } }
        public Vector3d Normal { get { return normal; } set { normal = value; } }
        /// <summary>
        /// Thickness always reads 0 and assignments are dropped, while a ZWCAD line stores its
        /// thickness.
        /// </summary>
        public double Thickness { get { return 0; } set { } }
        internal override IEnumerable<Point3d> ExtentPoints() { yield return start; yield return end; }
        internal override void Transform(Matrix3d m) { start = m.Apply(start); end = m.Apply(end); }
        internal override IEnumerable<Prim> Primitives() { yield return Prim.Seg(start, end); }
        internal override void SaveFields(RecordWriter w) { base.SaveFields(w); w.Pt("start", start); w.Pt("end", end); }
        internal override void LoadFields(RecordReader r) { base.LoadFields(r); start = r.Pt("start"); end = r.Pt("end"); }
    }

    public class Circle : Curve
    {
        internal Point3d center;
        internal double radius;
        internal Vector3d normal = Vector3d.ZAxis;
        public Circle() { }
        public Circle(Point3d center, Vector3d normal, double radius) { this.center = center; this.normal = normal; this.radius = radius; }
        public Point3d Center { get { return center; } set { center = value; } }
        public double Radius { get { return radius; } set { if (value <= 0) throw new Runtime.Exception(ErrorStatus.InvalidInput, "radius"); radius = value; } }
        public double Diameter { get { return 2 * radius; } set { Radius = value / 2; } }
        public double Circumference { get { return 2 * Math.PI * radius; } }
        public Vector3d Normal { get { return normal; } set { normal = value; } }
        public override bool Closed { get { return true; } set { } }
        public override double Area { get { return Math.PI * radius * radius; } }
        public override Point3d StartPoint { get { return center + new Vector3d(radius, 0, 0); } set { } }
        public override Point3d EndPoint { get { return StartPoint; } set { } }
        internal override IEnumerable<Point3d> ExtentPoints()
        {
            yield return new Point3d(center.X - radius, center.Y - radius, center.Z);
            yield return new Point3d(center.X + radius, center.Y + radius, center.Z);
        }
        internal override void Transform(Matrix3d m)
        {
            var p = m.Apply(center + new Vector3d(radius, 0, 0));
            center = m.Apply(center);
            radius = center.DistanceTo(p);
        }
        internal override IEnumerable<Prim> Primitives() { yield return Prim.ArcOf(center, radius, 0, 2 * Math.PI); }
        internal override void SaveFields(RecordWriter w) { base.SaveFields(w); w.Pt("center", center); w.D("radius", radius); }
        internal override void LoadFields(RecordReader r) { base.LoadFields(r); center = r.Pt("center"); radius = r.D("radius"); }
    }

    public sealed class Arc : Curve
    {
        internal Point3d center;
        internal double radius, startAngle, endAngle;
        internal Vector3d normal = Vector3d.ZAxis;
        public Arc() { }
        public Arc(Point3d center, double radius, double startAngle, double endAngle) { this.center = center; this.radius = radius; this.startAngle = GeomUtil.Norm(startAngle); this.endAngle = GeomUtil.Norm(endAngle); }
        public Arc(Point3d center, Vector3d normal, double radius, double startAngle, double endAngle) : this(center, radius, startAngle, endAngle) { this.normal = normal; }
        public Point3d Center { get { return center; } set { center = value; } }
        public double Radius { get { return radius; } set { radius = value; } }
        public double StartAngle { get { return startAngle; } set { startAngle = GeomUtil.Norm(value); } }
        public double EndAngle { get { return endAngle; } set { endAngle = GeomUtil.Norm(value); } }
        public double TotalAngle { get { return GeomUtil.Sweep(startAngle, endAngle); } }
        public double Length { get { return radius * TotalAngle; } }
        public Vector3d Normal { get { return normal; } set { normal = value; } }
        public override Point3d StartPoint { get { return GeomUtil.OnCircle(center, radius, startAngle); } set { } }
        public override Point3d EndPoint { get { return GeomUtil.OnCircle(center, radius, endAngle); } set { } }
        internal override IEnumerable<Point3d> ExtentPoints() { return Prim.ArcOf(center, radius, startAngle, endAngle).ExtentPoints(); }
        internal override void Transform(Matrix3d m)
        {
            var s = m.Apply(StartPoint); var e = m.Apply(EndPoint);
            center = m.Apply(center);
            radius = center.DistanceTo(s);
            if (m.Det3() < 0) { var t = s; s = e; e = t; }
            startAngle = GeomUtil.Norm(Math.Atan2(s.Y - center.Y, s.X - center.X));
            endAngle = GeomUtil.Norm(Math.Atan2(e.Y - center.Y, e.X - center.X));
        }
        internal override IEnumerable<Prim> Primitives() { yield return Prim.ArcOf(center, radius, startAngle, endAngle); }
        internal override void SaveFields(RecordWriter w) { base.SaveFields(w); w.Pt("center", center); w.D("radius", radius); w.D("start", startAngle); w.D("end", endAngle); }
        internal override void LoadFields(RecordReader r) { base.LoadFields(r); center = r.Pt("center"); radius = r.D("radius"); startAngle = r.D("start"); endAngle = r.D("end"); }
    }

    internal struct PVertex
    {
        public Point2d Pt; public double Bulge, StartWidth, EndWidth;
        public PVertex(Point2d p, double b, double sw, double ew) { Pt = p; Bulge = b; StartWidth = sw; EndWidth = ew; }
    }

    /// <summary>Lightweight polyline (COM: ZcadLWPolyline).</summary>
    public class Polyline : Curve
    {
        internal List<PVertex> vertices = new List<PVertex>();
        internal bool closed;
        internal double elevation;
        internal Vector3d normal = Vector3d.ZAxis;

        public Polyline() { }
        public Polyline(int vertices) { }

        public int NumberOfVertices { get { return vertices.Count; } }
        public override bool Closed { get { return closed; } set { closed = value; } }
        public double Elevation { get { return elevation; } set { elevation = value; } }
        public Vector3d Normal { get { return normal; } set { normal = value; } }
        public double ConstantWidth
        {
            get { return vertices.Count == 0 ? 0 : vertices[0].StartWidth; }
            set { for (int i = 0; i < vertices.Count; i++) { var v = vertices[i]; v.StartWidth = v.EndWidth = value; vertices[i] = v; } }
        }
        public bool IsOnlyLines { get { return vertices.All(v => v.Bulge == 0); } }
        public bool HasBulges { get { return !IsOnlyLines; } }
        /// <summary>
        /// Always false and the setter is ignored, while ZWCAD stores the linetype-generation flag.
        /// </summary>
        public bool Plinegen { get { return false; } set { } }

        public void AddVertexAt(int index, Point2d pt, double bulge, double startWidth, double endWidth)
        {
            if (index < 0 || index > vertices.Count) throw new Runtime.Exception(ErrorStatus.InvalidInput, "vertex index");
            vertices.Insert(index, new PVertex(pt, bulge, startWidth, endWidth));
        }
        public void RemoveVertexAt(int index) { vertices.RemoveAt(index); }
        public Point2d GetPoint2dAt(int index) { return vertices[index].Pt; }
        public Point3d GetPoint3dAt(int index) { var p = vertices[index].Pt; return new Point3d(p.X, p.Y, elevation); }
        public void SetPointAt(int index, Point2d pt) { var v = vertices[index]; v.Pt = pt; vertices[index] = v; }
        public double GetBulgeAt(int index) { return vertices[index].Bulge; }
        public void SetBulgeAt(int index, double bulge) { var v = vertices[index]; v.Bulge = bulge; vertices[index] = v; }
        public double GetStartWidthAt(int index) { return vertices[index].StartWidth; }
        public double GetEndWidthAt(int index) { return vertices[index].EndWidth; }
        public void SetStartWidthAt(int index, double w) { var v = vertices[index]; v.StartWidth = w; vertices[index] = v; }
        public void SetEndWidthAt(int index, double w) { var v = vertices[index]; v.EndWidth = w; vertices[index] = v; }
        public SegmentType GetSegmentType(int index) { return vertices[index].Bulge == 0 ? SegmentType.Line : SegmentType.Arc; }
        public double Length { get { return CurveLength; } }
        public override double EndParam { get { return closed ? vertices.Count : Math.Max(0, vertices.Count - 1); } }
        public override Point3d StartPoint { get { return vertices.Count == 0 ? Point3d.Origin : GetPoint3dAt(0); } set { } }
        public override Point3d EndPoint { get { return vertices.Count == 0 ? Point3d.Origin : (closed ? GetPoint3dAt(0) : GetPoint3dAt(vertices.Count - 1)); } set { } }
        public override double Area { get { return Math.Abs(GeomUtil.SignedArea(Primitives())); } }

        internal override IEnumerable<Prim> Primitives()
        {
            int n = vertices.Count;
            int segs = closed ? n : n - 1;
            for (int i = 0; i < segs; i++)
            {
                var a = vertices[i]; var b = vertices[(i + 1) % n];
                yield return Prim.FromBulge(new Point3d(a.Pt.X, a.Pt.Y, elevation), new Point3d(b.Pt.X, b.Pt.Y, elevation), a.Bulge);
            }
        }

        internal override IEnumerable<Point3d> ExtentPoints()
        {
            if (vertices.Count == 1) return new[] { GetPoint3dAt(0) };
            return Primitives().SelectMany(p => p.ExtentPoints());
        }

        internal override void Transform(Matrix3d m)
        {
            bool mirror = m.Det3() < 0;
            double scale = m.GetScale();
            for (int i = 0; i < vertices.Count; i++)
            {
                var v = vertices[i];
                var p = m.Apply(new Point3d(v.Pt.X, v.Pt.Y, elevation));
                v.Pt = new Point2d(p.X, p.Y);
                if (mirror) v.Bulge = -v.Bulge;
                v.StartWidth *= scale; v.EndWidth *= scale;
                vertices[i] = v;
            }
            if (vertices.Count > 0) elevation = m.Apply(new Point3d(0, 0, elevation)).Z;
        }

        public override void Explode(DBObjectCollection entitySet)
        {
            foreach (var p in Primitives())
            {
                Entity e = p.IsArc ? (Entity)new Arc(p.Center, p.Radius, p.A0, p.A1) : new Line(p.P0, p.P1);
                CopyCommon(this, e);
                entitySet.Add(e);
            }
        }

        internal static void CopyCommon(Entity from, Entity to)
        {
            to.pendingLayer = from.Layer; to.color = from.color; to.pendingLinetype = from.Linetype; to.ltscale = from.ltscale;
        }

        internal override void SaveFields(RecordWriter w)
        {
            base.SaveFields(w);
            w.Bool("closed", closed); w.D("elevation", elevation);
            w.Str("vertices", string.Join(";", vertices.Select(v => RecordWriter.Num(v.Pt.X) + "," + RecordWriter.Num(v.Pt.Y) + "," + RecordWriter.Num(v.Bulge) + "," + RecordWriter.Num(v.StartWidth) + "," + RecordWriter.Num(v.EndWidth))));
        }
        internal override void LoadFields(RecordReader r)
        {
            base.LoadFields(r);
            closed = r.Bool("closed"); elevation = r.D("elevation");
            vertices = new List<PVertex>();
            foreach (var s in r.Str("vertices", "").Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
            {
                var d = s.Split(',').Select(RecordReader.Num).ToArray();
                vertices.Add(new PVertex(new Point2d(d[0], d[1]), d.Length > 2 ? d[2] : 0, d.Length > 3 ? d[3] : 0, d.Length > 4 ? d[4] : 0));
            }
        }
    }

    public enum SegmentType { Line = 0, Arc = 1, Coincident = 2, Point = 3, Empty = 4 }

    /// <summary>2D polyline with 3D vertices (COM: ZcadPolyline, made by AddPolyline).</summary>
    public sealed class Polyline2d : Curve
    {
        internal List<Point3d> points = new List<Point3d>();
        internal List<double> bulges = new List<double>();
        internal bool closed;
        public Polyline2d() { }
        public override bool Closed { get { return closed; } set { closed = value; } }
        internal int Count { get { return points.Count; } }
        internal override IEnumerable<Prim> Primitives()
        {
            int n = points.Count, segs = closed ? n : n - 1;
            for (int i = 0; i < segs; i++) yield return Prim.FromBulge(points[i], points[(i + 1) % n], i < bulges.Count ? bulges[i] : 0);
        }
        internal override IEnumerable<Point3d> ExtentPoints() { return points.Count == 1 ? points : Primitives().SelectMany(p => p.ExtentPoints()); }
        internal override void Transform(Matrix3d m)
        {
            for (int i = 0; i < points.Count; i++) points[i] = m.Apply(points[i]);
            if (m.Det3() < 0) for (int i = 0; i < bulges.Count; i++) bulges[i] = -bulges[i];
        }
        public override Point3d StartPoint { get { return points.Count == 0 ? Point3d.Origin : points[0]; } set { } }
        public override Point3d EndPoint { get { return points.Count == 0 ? Point3d.Origin : (closed ? points[0] : points[points.Count - 1]); } set { } }
        public double Length { get { return CurveLength; } }
        public override double Area { get { return Math.Abs(GeomUtil.SignedArea(Primitives())); } }
        internal override void SaveFields(RecordWriter w)
        {
            base.SaveFields(w); w.Bool("closed", closed);
            w.Str("vertices", string.Join(";", points.Select((p, i) => RecordWriter.Num(p.X) + "," + RecordWriter.Num(p.Y) + "," + RecordWriter.Num(p.Z) + "," + RecordWriter.Num(i < bulges.Count ? bulges[i] : 0))));
        }
        internal override void LoadFields(RecordReader r)
        {
            base.LoadFields(r); closed = r.Bool("closed");
            points = new List<Point3d>(); bulges = new List<double>();
            foreach (var s in r.Str("vertices", "").Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
            {
                var d = s.Split(',').Select(RecordReader.Num).ToArray();
                points.Add(new Point3d(d[0], d[1], d[2])); bulges.Add(d.Length > 3 ? d[3] : 0);
            }
        }
    }

    public sealed class DBPoint : Entity
    {
        internal Point3d position;
        public DBPoint() { }
        public DBPoint(Point3d position) { this.position = position; }
        public Point3d Position { get { return position; } set { position = value; } }
        internal override IEnumerable<Point3d> ExtentPoints() { yield return position; }
        internal override void Transform(Matrix3d m) { position = m.Apply(position); }
        internal override IEnumerable<Prim> Primitives() { yield return Prim.Seg(position, position); }
        internal override void SaveFields(RecordWriter w) { base.SaveFields(w); w.Pt("position", position); }
        internal override void LoadFields(RecordReader r) { base.LoadFields(r); position = r.Pt("position"); }
    }

    public enum TextHorizontalMode { TextLeft = 0, TextCenter = 1, TextRight = 2, TextAlign = 3, TextMid = 4, TextFit = 5 }
    public enum TextVerticalMode { TextBase = 0, TextBottom = 1, TextVerticalMid = 2, TextTop = 3 }

    public class DBText : Entity
    {
        internal Point3d position, alignment;
        internal string text = "";
        internal double height = 2.5, rotation, widthFactor = 1, oblique;
        internal TextHorizontalMode hmode;
        internal TextVerticalMode vmode;
        internal long textStyle;

        public DBText() { }
        public Point3d Position { get { return position; } set { position = value; } }
        public Point3d AlignmentPoint { get { return alignment; } set { alignment = value; } }
        public string TextString { get { return text; } set { text = value ?? ""; } }
        public double Height { get { return height; } set { height = value; } }
        public double Rotation { get { return rotation; } set { rotation = value; } }
        public double WidthFactor { get { return widthFactor; } set { widthFactor = value; } }
        public double Oblique { get { return oblique; } set { oblique = value; } }
        public TextHorizontalMode HorizontalMode { get { return hmode; } set { hmode = value; } }
        public TextVerticalMode VerticalMode { get { return vmode; } set { vmode = value; } }
        /// <summary>
        /// Always reads BaseLeft and ignores assignments. ZWCAD's Justify reflects the horizontal
        /// and vertical modes and sets both of them when assigned.
        /// </summary>
        public AttachmentPoint Justify { get { return AttachmentPoint.BaseLeft; } set { } }
        public ObjectId TextStyleId { get { return db == null ? ObjectId.Null : db.Id(textStyle); } set { textStyle = value.h; } }
        public string TextStyleName { get { var r = db == null ? null : db.GetByHandle(textStyle) as TextStyleTableRecord; return r == null ? "Standard" : r.Name; } }
        /// <summary>
        /// The normal is fixed to the Z axis and assignments are dropped, while ZWCAD stores a text
        /// normal.
        /// </summary>
        public Vector3d Normal { get { return Vector3d.ZAxis; } set { } }
        /// <summary>
        /// Always false and never stored, while ZWCAD keeps the text's mirror flag.
        /// </summary>
        public bool IsMirroredInX { get { return false; } set { } }

        internal override void PrepareForOtherDatabase(Entity source) { base.PrepareForOtherDatabase(source); textStyle = 0; }

        internal Point3d InsertionBase { get { return hmode == TextHorizontalMode.TextLeft && vmode == TextVerticalMode.TextBase ? position : alignment; } }

        internal override IEnumerable<Point3d> ExtentPoints()
        {
            // Text box estimate: 0.8 x height per character, from the insertion point along the rotation.
            double w = Math.Max(1, text.Length) * height * 0.8 * widthFactor;
            Point3d p0 = position;
            if (hmode == TextHorizontalMode.TextCenter || hmode == TextHorizontalMode.TextMid) p0 = alignment - new Vector3d(Math.Cos(rotation), Math.Sin(rotation), 0) * (w / 2);
            else if (hmode == TextHorizontalMode.TextRight) p0 = alignment - new Vector3d(Math.Cos(rotation), Math.Sin(rotation), 0) * w;
            var ux = new Vector3d(Math.Cos(rotation), Math.Sin(rotation), 0);
            var uy = new Vector3d(-Math.Sin(rotation), Math.Cos(rotation), 0);
            yield return p0; yield return p0 + ux * w; yield return p0 + uy * height; yield return p0 + ux * w + uy * height;
        }

        internal override void Transform(Matrix3d m)
        {
            var u = new Vector3d(Math.Cos(rotation), Math.Sin(rotation), 0);
            var dir = m.ApplyVector(u);
            double scale = dir.Length;
            bool readable = m.Det3() < 0 && Convert.ToInt32((db ?? HostApplicationServices.WorkingDatabase ?? new Database(true, true)).sysvars.Get("MIRRTEXT")) == 0;
            if (readable)
            {
                // MIRRTEXT 0: the text box is mirrored but the text keeps reading forwards
                double w = Math.Max(1, text.Length) * height * 0.8 * widthFactor;
                if (hmode == TextHorizontalMode.TextLeft) position = m.Apply(position + u * w);
                else position = m.Apply(position);
                alignment = m.Apply(alignment);
                dir = dir.Negate();
            }
            else { position = m.Apply(position); alignment = m.Apply(alignment); }
            rotation = GeomUtil.Norm(Math.Atan2(dir.Y, dir.X));
            height *= scale;
        }

        internal override IEnumerable<Prim> Primitives()
        {
            var pts = ExtentPoints().ToArray();
            yield return Prim.Seg(pts[0], pts[1]); yield return Prim.Seg(pts[1], pts[3]); yield return Prim.Seg(pts[3], pts[2]); yield return Prim.Seg(pts[2], pts[0]);
        }

        internal override void SaveFields(RecordWriter w)
        {
            base.SaveFields(w);
            w.Pt("position", position); w.Pt("alignment", alignment); w.Str("text", text); w.D("height", height); w.D("rotation", rotation);
            w.D("widthfactor", widthFactor); w.Int("hmode", (int)hmode); w.Int("vmode", (int)vmode);
        }
        internal override void LoadFields(RecordReader r)
        {
            base.LoadFields(r);
            position = r.Pt("position"); alignment = r.Pt("alignment"); text = r.Str("text", ""); height = r.D("height", 2.5); rotation = r.D("rotation");
            widthFactor = r.D("widthfactor", 1); hmode = (TextHorizontalMode)r.Int("hmode", 0); vmode = (TextVerticalMode)r.Int("vmode", 0);
        }
    }

    public sealed class AttributeDefinition : DBText
    {
        internal string tag = "", prompt = "";
        internal bool invisible, constant, verifiable, preset, lockPosition;
        public AttributeDefinition() { }
        public AttributeDefinition(Point3d position, string text, string tag, string prompt, ObjectId style)
        {
            this.position = position; this.text = text ?? ""; this.tag = tag ?? ""; this.prompt = prompt ?? ""; textStyle = style.h;
        }
        public string Tag { get { return tag; } set { tag = (value ?? "").ToUpperInvariant(); } }
        public string Prompt { get { return prompt; } set { prompt = value ?? ""; } }
        public bool Invisible { get { return invisible; } set { invisible = value; } }
        public bool Constant { get { return constant; } set { constant = value; } }
        public bool Verifiable { get { return verifiable; } set { verifiable = value; } }
        public bool Preset { get { return preset; } set { preset = value; } }
        public bool LockPositionInBlock { get { return lockPosition; } set { lockPosition = value; } }
        public bool IsMTextAttributeDefinition { get { return false; } }
        internal override void SaveFields(RecordWriter w)
        {
            base.SaveFields(w); w.Str("tag", tag); w.Str("prompt", prompt); w.Bool("invisible", invisible); w.Bool("constant", constant);
            w.Bool("verify", verifiable); w.Bool("preset", preset);
        }
        internal override void LoadFields(RecordReader r)
        {
            base.LoadFields(r); tag = r.Str("tag", ""); prompt = r.Str("prompt", ""); invisible = r.Bool("invisible"); constant = r.Bool("constant");
            verifiable = r.Bool("verify"); preset = r.Bool("preset");
        }
    }

    public sealed class AttributeReference : DBText
    {
        internal string tag = "";
        internal bool invisible, constant;
        public AttributeReference() { }
        public AttributeReference(Point3d position, string text, string tag, ObjectId style) { this.position = position; this.text = text ?? ""; this.tag = tag ?? ""; textStyle = style.h; }
        public string Tag { get { return tag; } set { tag = (value ?? "").ToUpperInvariant(); } }
        public bool Invisible { get { return invisible; } set { invisible = value; } }
        public bool IsConstant { get { return constant; } }
        /// <summary>
        /// Always false and never stored on an attribute reference, while the host reports and
        /// stores the lock flag.
        /// </summary>
        public bool LockPositionInBlock { get { return false; } set { } }
        public bool IsMTextAttribute { get { return false; } }

        /// <summary>Takes tag, default text, text properties and the transformed position from the definition.</summary>
        public void SetAttributeFromBlock(AttributeDefinition attributeDefinition, Matrix3d blockTransform)
        {
            var d = attributeDefinition;
            tag = d.tag; text = d.text; height = d.height; rotation = d.rotation; widthFactor = d.widthFactor; oblique = d.oblique;
            hmode = d.hmode; vmode = d.vmode; textStyle = d.textStyle; invisible = d.invisible; constant = d.constant;
            position = d.position; alignment = d.alignment;
            layer = d.db == db || db == null ? d.layer : layer;
            if (db == null) pendingLayer = d.Layer;
            color = d.color; visible = d.visible;
            Transform(blockTransform);
        }
        public void SetAttributeFromBlock(Matrix3d blockTransform) { Transform(blockTransform); }

        internal override void SaveFields(RecordWriter w) { base.SaveFields(w); w.Str("tag", tag); w.Bool("invisible", invisible); w.Bool("constant", constant); }
        internal override void LoadFields(RecordReader r) { base.LoadFields(r); tag = r.Str("tag", ""); invisible = r.Bool("invisible"); constant = r.Bool("constant"); }
    }

    public enum AttachmentPoint
    {
        TopLeft = 1, TopCenter = 2, TopRight = 3, MiddleLeft = 4, MiddleCenter = 5, MiddleRight = 6, BottomLeft = 7, BottomCenter = 8, BottomRight = 9,
        BaseLeft = 0, BaseCenter = 1, BaseRight = 2,
    }

    public sealed class MText : Entity
    {
        internal Point3d location;
        internal string contents = "";
        internal double height = 2.5, width, rotation;
        internal AttachmentPoint attachment = AttachmentPoint.TopLeft;
        internal long textStyle;
        public MText() { }
        public Point3d Location { get { return location; } set { location = value; } }
        public string Contents { get { return contents; } set { contents = value ?? ""; } }
        /// <summary>
        /// Only \P paragraph breaks are turned into newlines. Other formatting codes stay in the
        /// result, while ZWCAD returns the plain text with formatting removed.
        /// </summary>
        public string Text { get { return contents.Replace("\\P", "\n"); } }
        public double TextHeight { get { return height; } set { height = value; } }
        public double Width { get { return width; } set { width = value; } }
        public double Rotation { get { return rotation; } set { rotation = value; } }
        public AttachmentPoint Attachment { get { return attachment; } set { attachment = value; } }
        public ObjectId TextStyleId { get { return db == null ? ObjectId.Null : db.Id(textStyle); } set { textStyle = value.h; } }
        /// <summary>
        /// This is an estimate from the line count times the text height, not the height measured
        /// from the rendered font as the host gives.
        /// </summary>
        public double ActualHeight { get { return height * Math.Max(1, Text.Split('\n').Length); } }
        /// <summary>
        /// This is an estimate of 0.8 × height per character of the longest line, with no font
        /// metrics. For example, "ab\Pabcd" at height 2.5 gives 4 × 2.5 × 0.8 = 8.
        /// </summary>
        public double ActualWidth { get { return Text.Split('\n').Max(l => l.Length) * height * 0.8; } }
        internal override IEnumerable<Point3d> ExtentPoints()
        {
            double w = width > 0 ? width : ActualWidth, h = ActualHeight;
            yield return location; yield return location + new Vector3d(w, 0, 0); yield return location - new Vector3d(0, h, 0); yield return location + new Vector3d(w, -h, 0);
        }
        internal override void Transform(Matrix3d m)
        {
            var dir = m.ApplyVector(new Vector3d(Math.Cos(rotation), Math.Sin(rotation), 0));
            location = m.Apply(location); rotation = GeomUtil.Norm(Math.Atan2(dir.Y, dir.X)); height *= dir.Length; width *= dir.Length;
        }
        internal override void SaveFields(RecordWriter w)
        {
            base.SaveFields(w); w.Pt("location", location); w.Str("contents", contents); w.D("height", height); w.D("width", width); w.D("rotation", rotation); w.Int("attachment", (int)attachment);
        }
        internal override void LoadFields(RecordReader r)
        {
            base.LoadFields(r); location = r.Pt("location"); contents = r.Str("contents", ""); height = r.D("height", 2.5); width = r.D("width"); rotation = r.D("rotation"); attachment = (AttachmentPoint)r.Int("attachment", 1);
        }
    }

    public sealed class AttributeCollection : IEnumerable
    {
        private readonly BlockReference owner;
        internal AttributeCollection(BlockReference owner) { this.owner = owner; }
        public int Count { get { return owner.Attributes().Count(); } }
        public ObjectId this[int index] { get { return owner.Attributes().ElementAt(index).Id; } }
        public ObjectId AppendAttribute(AttributeReference attributeToAppend)
        {
            if (owner.db == null) throw new Runtime.Exception(ErrorStatus.NotInDatabase, "the block reference is not in a database");
            owner.UpgradeOpen();
            owner.db.AddObject(attributeToAppend, owner.Id);
            owner.attributes.Add(attributeToAppend.handle);
            return attributeToAppend.Id;
        }
        public IEnumerator GetEnumerator()
        {
            var ids = new List<ObjectId>();
            if (owner.db != null) foreach (long h in owner.attributes) { var a = owner.db.GetByHandle(h); if (a != null) ids.Add(a.Id); }
            return ids.GetEnumerator();
        }
    }

    public class BlockReference : Entity, IContainer
    {
        internal Point3d position;
        internal double rotation;
        internal Scale3d scale = new Scale3d(1);
        internal long block;
        internal string pendingBlock;
        internal List<long> attributes = new List<long>();
        internal Vector3d normal = Vector3d.ZAxis;

        public BlockReference(Point3d position, ObjectId blockTableRecord)
        {
            this.position = position;
            block = blockTableRecord.h;
            if (!blockTableRecord.IsNull && !(blockTableRecord.db.Get(blockTableRecord) is BlockTableRecord)) throw new Runtime.Exception(ErrorStatus.InvalidInput, "not a block definition");
            if (!blockTableRecord.IsNull) pendingBlock = ((BlockTableRecord)blockTableRecord.db.Get(blockTableRecord)).Name;
        }
        internal BlockReference() { }

        public Point3d Position { get { return position; } set { position = value; } }
        public double Rotation { get { return rotation; } set { rotation = value; } }
        public Scale3d ScaleFactors { get { return scale; } set { scale = value; } }
        public Vector3d Normal { get { return normal; } set { normal = value; } }
        public ObjectId BlockTableRecord { get { return db == null ? ObjectId.Null : db.Id(block); } set { block = value.h; } }
        /// <summary>
        /// Dynamic blocks are not modelled. This returns the same record as BlockTableRecord,
        /// AnonymousBlockTableRecord is always null and IsDynamicBlock is always false, while ZWCAD
        /// tells these apart for dynamic block references.
        /// </summary>
        public ObjectId DynamicBlockTableRecord { get { return BlockTableRecord; } }
        public ObjectId AnonymousBlockTableRecord { get { return ObjectId.Null; } }
        public bool IsDynamicBlock { get { return false; } }
        /// <summary>The drawing a non-database copy was made from: the copy still measures and draws its block there.</summary>
        internal Database sourceDb;
        internal BlockTableRecord Definition { get { var d = db ?? sourceDb; return d == null ? null : d.GetByHandle(block) as BlockTableRecord; } }
        public string Name { get { var d = Definition; return d != null ? d.Name : (pendingBlock ?? ""); } }
        public AttributeCollection AttributeCollection { get { return new AttributeCollection(this); } }
        /// <summary>
        /// The context is ignored, while the host adds an annotation scale to the object.
        /// </summary>
        public void AddContext(ObjectContext context) { }

        internal IEnumerable<AttributeReference> Attributes()
        {
            if (db == null) yield break;
            foreach (long h in attributes.ToArray())
            {
                var a = db.GetByHandle(h) as AttributeReference;
                if (a != null && !a.erased) yield return a;
            }
        }

        /// <summary>Block coordinates to world: translation to Position, rotation about Z, scaling, minus the block origin.</summary>
        public Matrix3d BlockTransform
        {
            get
            {
                var d = Definition;
                Point3d origin = d == null ? Point3d.Origin : d.Origin;
                var s = new Matrix3d(new double[] { scale.X, 0, 0, 0, 0, scale.Y, 0, 0, 0, 0, scale.Z, 0, 0, 0, 0, 1 });
                return Matrix3d.Displacement(position.GetAsVector()) * Matrix3d.Rotation(rotation, normal, Point3d.Origin) * s * Matrix3d.Displacement(origin.GetAsVector().Negate());
            }
        }

        internal IEnumerable<Entity> DefinitionEntities()
        {
            var d = Definition;
            if (d == null) return Enumerable.Empty<Entity>();
            return d.Entities().Where(e => !(e is AttributeDefinition));
        }

        internal override IEnumerable<Point3d> ExtentPoints()
        {
            var m = BlockTransform;
            var pts = new List<Point3d>();
            foreach (var e in DefinitionEntities())
            {
                var b = e.BoundsOrNull();
                if (!b.HasValue) continue;
                var x = b.Value; x.TransformBy(m);
                pts.Add(x.MinPoint); pts.Add(x.MaxPoint);
            }
            foreach (var a in Attributes()) if (!a.invisible && a.text.Length > 0) pts.AddRange(a.ExtentPoints());
            if (pts.Count == 0) pts.Add(position);
            return pts;
        }

        internal override IEnumerable<Prim> Primitives()
        {
            var m = BlockTransform;
            foreach (var e in DefinitionEntities())
                foreach (var p in e.Primitives()) yield return p.Transformed(m);
        }

        internal override void Transform(Matrix3d m)
        {
            var xdir = m.ApplyVector(new Vector3d(Math.Cos(rotation), Math.Sin(rotation), 0) * scale.X);
            var ydir = m.ApplyVector(new Vector3d(-Math.Sin(rotation), Math.Cos(rotation), 0) * scale.Y);
            var zlen = m.ApplyVector(Vector3d.ZAxis * scale.Z).Length * Math.Sign(scale.Z == 0 ? 1 : scale.Z);
            position = m.Apply(position);
            double sx = xdir.Length, sy = ydir.Length;
            double cross = xdir.X * ydir.Y - xdir.Y * ydir.X;
            double rot = Math.Atan2(xdir.Y, xdir.X);
            if (cross < 0)
            {
                // mirrored: keep Y up and flip X
                sx = -sx;
                rot = Math.Atan2(-xdir.Y, -xdir.X);
            }
            rotation = GeomUtil.Norm(rot);
            scale = new Scale3d(sx, sy, zlen);
            if (db != null) foreach (var a in Attributes()) a.Transform(m);
        }

        public override void Explode(DBObjectCollection entitySet)
        {
            var m = BlockTransform;
            foreach (var e in DefinitionEntities())
            {
                var c = (Entity)e.Clone();
                c.Transform(m);
                c.pendingLayer = e.Layer == "0" ? Layer : e.Layer;
                c.pendingLinetype = e.Linetype;
                entitySet.Add(c);
            }
        }

        internal override void OnErased(bool erasing)
        {
            if (db == null) return;
            foreach (long h in attributes) { var a = db.GetByHandle(h); if (a != null) a.erased = erasing; }
        }

        internal override void OnAddedToDatabase()
        {
            base.OnAddedToDatabase();
            if (pendingBlock != null && (db.GetByHandle(block) as BlockTableRecord) == null)
            {
                var bt = (BlockTable)db.Get(db.BlockTableId);
                var d = bt.Find(pendingBlock);
                block = d == null ? 0 : d.handle;
            }
            pendingBlock = null;
        }

        internal override void PrepareForOtherDatabase(Entity source)
        {
            base.PrepareForOtherDatabase(source);
            pendingBlock = ((BlockReference)source).Name; block = 0;
        }

        internal override void AfterClone(DBObject source)
        {
            attributes = new List<long>();
            pendingBlock = ((BlockReference)source).Name;
            sourceDb = source.db ?? ((BlockReference)source).sourceDb;
        }

        void IContainer.AddChild(DBObject child, string key) { attributes.Add(child.handle); }
        void IContainer.RemoveChild(ObjectId id) { attributes.Remove(id.h); }

        internal override void SaveFields(RecordWriter w)
        {
            base.SaveFields(w);
            w.Str("block", Name); w.Pt("position", position); w.D("rotation", rotation); w.D("sx", scale.X); w.D("sy", scale.Y); w.D("sz", scale.Z);
        }
        internal override void LoadFields(RecordReader r)
        {
            base.LoadFields(r);
            pendingBlock = r.Str("block", ""); position = r.Pt("position"); rotation = r.D("rotation"); scale = new Scale3d(r.D("sx", 1), r.D("sy", 1), r.D("sz", 1));
        }
    }

    // ---------------- dimensions ----------------

    public abstract class Dimension : Entity
    {
        internal long dimStyle;
        internal string pendingStyle;
        internal Point3d textPosition;
        internal string dimText = "";
        internal double textRotation;
        internal bool textDefined;

        public ObjectId DimensionStyle { get { return db == null ? ObjectId.Null : db.Id(dimStyle); } set { dimStyle = value.h; if (value.db != null) pendingStyle = ((SymbolTableRecord)value.db.Get(value)).Name; } }
        public string DimensionStyleName
        {
            get { var r = db == null ? null : db.GetByHandle(dimStyle) as DimStyleTableRecord; return r != null ? r.Name : (pendingStyle ?? "Standard"); }
            set { pendingStyle = value; if (db != null) { var r = ((DimStyleTable)db.Get(db.DimStyleTableId)).Find(value); if (r == null) throw new Runtime.Exception(ErrorStatus.KeyNotFound, value); dimStyle = r.handle; } }
        }
        public Point3d TextPosition { get { return textDefined ? textPosition : DefaultTextPosition; } set { textPosition = value; textDefined = true; } }
        public string DimensionText { get { return dimText; } set { dimText = value ?? ""; } }
        public double TextRotation { get { return textRotation; } set { textRotation = value; } }
        public abstract double Measurement { get; }
        internal abstract Point3d DefaultTextPosition { get; }
        public double Dimscale
        {
            get { var r = db == null ? null : db.GetByHandle(dimStyle) as DimStyleTableRecord; return r == null ? 1 : r.Dimscale; }
            // Assignments are dropped, so the value always comes from the dimension style, or 1
            // without one. ZWCAD stores a per-dimension override.
            set { }
        }
        /// <summary>
        /// Always reads False and ignores assignments, while the host reports and sets the
        /// annotative state.
        /// </summary>
        public AnnotativeStates Annotative { get { return AnnotativeStates.False; } set { } }
        public bool UsingDefaultTextPosition { get { return !textDefined; } }

        internal override void OnAddedToDatabase()
        {
            base.OnAddedToDatabase();
            var t = (DimStyleTable)db.Get(db.DimStyleTableId);
            if (t == null) return;
            if (pendingStyle != null) { var r = t.Find(pendingStyle); dimStyle = r != null ? r.handle : db.dimstyle; }
            else if (dimStyle == 0 || db.GetByHandle(dimStyle) == null) dimStyle = db.dimstyle;
            pendingStyle = null;
        }

        internal override void PrepareForOtherDatabase(Entity source)
        {
            base.PrepareForOtherDatabase(source);
            pendingStyle = ((Dimension)source).DimensionStyleName; dimStyle = 0;
        }

        internal override void SaveFields(RecordWriter w)
        {
            base.SaveFields(w); w.Str("style", DimensionStyleName); w.Str("text", dimText); if (textDefined) w.Pt("textpos", textPosition);
        }
        internal override void LoadFields(RecordReader r)
        {
            base.LoadFields(r); pendingStyle = r.Str("style", "Standard"); dimText = r.Str("text", "");
            if (r.Has("textpos")) { textPosition = r.Pt("textpos"); textDefined = true; }
        }
    }

    public sealed class RotatedDimension : Dimension
    {
        internal Point3d xline1, xline2, dimLine;
        internal double rotation, oblique;
        public RotatedDimension() { }
        public RotatedDimension(double rotation, Point3d line1Point, Point3d line2Point, Point3d dimensionLinePoint, string dimensionText, ObjectId dimensionStyle)
        {
            this.rotation = rotation; xline1 = line1Point; xline2 = line2Point; dimLine = dimensionLinePoint; dimText = dimensionText ?? ""; DimensionStyle = dimensionStyle;
        }
        public Point3d XLine1Point { get { return xline1; } set { xline1 = value; } }
        public Point3d XLine2Point { get { return xline2; } set { xline2 = value; } }
        public Point3d DimLinePoint { get { return dimLine; } set { dimLine = value; } }
        public double Rotation { get { return rotation; } set { rotation = value; } }
        public double Oblique { get { return oblique; } set { oblique = value; } }
        /// <summary>Distance between the extension line points measured along the rotation direction.</summary>
        public override double Measurement
        {
            get { var d = xline1.GetVectorTo(xline2); return Math.Abs(d.X * Math.Cos(rotation) + d.Y * Math.Sin(rotation)); }
        }
        private Point3d Foot(Point3d p)
        {
            var u = new Vector3d(Math.Cos(rotation), Math.Sin(rotation), 0);
            var v = dimLine.GetVectorTo(p);
            return dimLine + u * v.DotProduct(u);
        }
        internal override Point3d DefaultTextPosition { get { var a = Foot(xline1); var b = Foot(xline2); return new Point3d((a.X + b.X) / 2, (a.Y + b.Y) / 2, (a.Z + b.Z) / 2); } }
        internal override IEnumerable<Point3d> ExtentPoints() { yield return xline1; yield return xline2; yield return Foot(xline1); yield return Foot(xline2); yield return TextPosition; }
        internal override IEnumerable<Prim> Primitives() { yield return Prim.Seg(xline1, Foot(xline1)); yield return Prim.Seg(xline2, Foot(xline2)); yield return Prim.Seg(Foot(xline1), Foot(xline2)); }
        internal override void Transform(Matrix3d m)
        {
            var dir = m.ApplyVector(new Vector3d(Math.Cos(rotation), Math.Sin(rotation), 0));
            xline1 = m.Apply(xline1); xline2 = m.Apply(xline2); dimLine = m.Apply(dimLine); textPosition = m.Apply(textPosition);
            rotation = GeomUtil.Norm(Math.Atan2(dir.Y, dir.X));
        }
        internal override void SaveFields(RecordWriter w) { base.SaveFields(w); w.Pt("xline1", xline1); w.Pt("xline2", xline2); w.Pt("dimline", dimLine); w.D("rotation", rotation); }
        internal override void LoadFields(RecordReader r) { base.LoadFields(r); xline1 = r.Pt("xline1"); xline2 = r.Pt("xline2"); dimLine = r.Pt("dimline"); rotation = r.D("rotation"); }
    }

    public sealed class AlignedDimension : Dimension
    {
        internal Point3d xline1, xline2, dimLine;
        public AlignedDimension() { }
        public AlignedDimension(Point3d line1Point, Point3d line2Point, Point3d dimensionLinePoint, string dimensionText, ObjectId dimensionStyle)
        {
            xline1 = line1Point; xline2 = line2Point; dimLine = dimensionLinePoint; dimText = dimensionText ?? ""; DimensionStyle = dimensionStyle;
        }
        public Point3d XLine1Point { get { return xline1; } set { xline1 = value; } }
        public Point3d XLine2Point { get { return xline2; } set { xline2 = value; } }
        public Point3d DimLinePoint { get { return dimLine; } set { dimLine = value; } }
        public override double Measurement { get { return xline1.DistanceTo(xline2); } }
        private Vector3d Offset()
        {
            var u = xline1.GetVectorTo(xline2).GetNormal();
            var v = xline1.GetVectorTo(dimLine);
            return v - u * v.DotProduct(u);
        }
        internal override Point3d DefaultTextPosition { get { var o = Offset(); return new Point3d((xline1.X + xline2.X) / 2 + o.X, (xline1.Y + xline2.Y) / 2 + o.Y, xline1.Z); } }
        internal override IEnumerable<Point3d> ExtentPoints() { var o = Offset(); yield return xline1; yield return xline2; yield return xline1 + o; yield return xline2 + o; }
        internal override IEnumerable<Prim> Primitives() { var o = Offset(); yield return Prim.Seg(xline1, xline1 + o); yield return Prim.Seg(xline2, xline2 + o); yield return Prim.Seg(xline1 + o, xline2 + o); }
        internal override void Transform(Matrix3d m) { xline1 = m.Apply(xline1); xline2 = m.Apply(xline2); dimLine = m.Apply(dimLine); textPosition = m.Apply(textPosition); }
        internal override void SaveFields(RecordWriter w) { base.SaveFields(w); w.Pt("xline1", xline1); w.Pt("xline2", xline2); w.Pt("dimline", dimLine); }
        internal override void LoadFields(RecordReader r) { base.LoadFields(r); xline1 = r.Pt("xline1"); xline2 = r.Pt("xline2"); dimLine = r.Pt("dimline"); }
    }

    // ---------------- viewports ----------------

    public sealed class Viewport : Entity
    {
        internal Point3d center;
        internal double width = 100, height = 100;
        internal Point2d viewCenter;
        internal double viewHeight = 100;
        internal Point3d viewTarget;
        internal Vector3d viewDirection = Vector3d.ZAxis;
        internal double twist;
        internal int number;
        internal bool on = true, locked, ucsPerViewport = true, nonRectClipOn;
        internal long clipEntity;
        internal List<long> frozenLayers = new List<long>();

        public Viewport() { }
        public Point3d CenterPoint { get { return center; } set { center = value; } }
        public double Width { get { return width; } set { width = value; } }
        public double Height { get { return height; } set { height = value; } }
        public Point2d ViewCenter { get { return viewCenter; } set { viewCenter = value; } }
        public double ViewHeight { get { return viewHeight; } set { viewHeight = value; } }
        public Point3d ViewTarget { get { return viewTarget; } set { viewTarget = value; } }
        public Vector3d ViewDirection { get { return viewDirection; } set { viewDirection = value; } }
        public double TwistAngle { get { return twist; } set { twist = value; } }
        /// <summary>Paper units per model unit (viewport height / view height).</summary>
        public double CustomScale
        {
            get { return viewHeight == 0 ? 1 : height / viewHeight; }
            set { if (value <= 0) throw new Runtime.Exception(ErrorStatus.InvalidInput, "scale"); viewHeight = height / value; }
        }
        /// <summary>
        /// Always reads CustomScale. Assigning Scale1To1 sets the custom scale to 1, and every
        /// other value is ignored, while ZWCAD applies each standard scale it offers.
        /// </summary>
        public StandardScaleType StandardScale { get { return StandardScaleType.CustomScale; } set { if (value == StandardScaleType.Scale1To1) CustomScale = 1; } }
        /// <summary>The CVPORT number of the viewport (1 is paper space itself).</summary>
        public int Number { get { return on ? number : -1; } }
        public bool On { get { return on; } set { on = value; } }
        public bool Locked { get { return locked; } set { locked = value; } }
        public bool UcsPerViewport { get { return ucsPerViewport; } set { ucsPerViewport = value; } }
        public bool NonRectClipOn { get { return nonRectClipOn; } set { nonRectClipOn = value; FitToClip(); } }
        public ObjectId NonRectClipEntityId { get { return db == null ? ObjectId.Null : db.Id(clipEntity); } set { clipEntity = value.h; FitToClip(); } }

        /// <summary>A clipped viewport takes the extents of its boundary (the scale of its view stays).</summary>
        private void FitToClip()
        {
            var e = !nonRectClipOn || db == null || clipEntity == 0 ? null : db.GetByHandle(clipEntity) as Entity;
            if (e == null) return;
            var pts = e.ExtentPoints().ToList();
            if (pts.Count == 0) return;
            double scale = CustomScale;
            double x0 = pts.Min(p => p.X), x1 = pts.Max(p => p.X), y0 = pts.Min(p => p.Y), y1 = pts.Max(p => p.Y);
            center = new Point3d((x0 + x1) / 2, (y0 + y1) / 2, center.Z);
            width = x1 - x0; height = y1 - y0;
            if (height > 0) viewHeight = height / scale;
        }
        /// <summary>
        /// Always false and never stored, while the host keeps the viewport's transparency flag.
        /// </summary>
        public bool TransparentOn { get { return false; } set { } }
        public bool Visible2 { get { return on; } }
        /// <summary>
        /// Does nothing, while the host regenerates the viewport's display.
        /// </summary>
        public void UpdateDisplay() { }

        public void FreezeLayersInViewport(IEnumerator layerIds)
        {
            while (layerIds.MoveNext())
            {
                var id = (ObjectId)layerIds.Current;
                if (!(id.Target is LayerTableRecord)) throw new Runtime.Exception(ErrorStatus.InvalidInput, "not a layer");
                if (!frozenLayers.Contains(id.h)) frozenLayers.Add(id.h);
            }
        }
        public void ThawLayersInViewport(IEnumerator layerIds)
        {
            while (layerIds.MoveNext()) frozenLayers.Remove(((ObjectId)layerIds.Current).h);
        }
        public void ThawAllLayersInViewport() { frozenLayers.Clear(); }
        public bool IsLayerFrozenInViewport(ObjectId layerId) { return frozenLayers.Contains(layerId.h); }
        public ObjectIdCollection GetFrozenLayers() { var c = new ObjectIdCollection(); if (db != null) foreach (var h in frozenLayers) c.Add(db.Id(h)); return c; }

        internal override void OnAppended(BlockTableRecord owner)
        {
            // Number the viewport like the host does (2, 3, ...) and freeze the layers whose default says so.
            if (number == 0) number = DrawingModel.NextViewportNumber(db);
            foreach (var l in ((LayerTable)db.Get(db.LayerTableId)).Records().OfType<LayerTableRecord>())
                if (l.vpDefault && !frozenLayers.Contains(l.handle)) frozenLayers.Add(l.handle);
        }

        internal override void PrepareForOtherDatabase(Entity source) { base.PrepareForOtherDatabase(source); frozenLayers.Clear(); number = 0; clipEntity = 0; }

        internal override IEnumerable<Point3d> ExtentPoints()
        {
            yield return new Point3d(center.X - width / 2, center.Y - height / 2, center.Z);
            yield return new Point3d(center.X + width / 2, center.Y + height / 2, center.Z);
        }
        internal override IEnumerable<Prim> Primitives()
        {
            var p = ExtentPoints().ToArray();
            var a = p[0]; var c = p[1]; var b = new Point3d(c.X, a.Y, a.Z); var d = new Point3d(a.X, c.Y, a.Z);
            yield return Prim.Seg(a, b); yield return Prim.Seg(b, c); yield return Prim.Seg(c, d); yield return Prim.Seg(d, a);
        }
        internal override void Transform(Matrix3d m) { double s = m.GetScale(); center = m.Apply(center); width *= s; height *= s; viewHeight *= 1; }

        internal override void SaveFields(RecordWriter w)
        {
            base.SaveFields(w);
            w.Pt("center", center); w.D("width", width); w.D("height", height); w.Pt2("viewcenter", viewCenter); w.D("viewheight", viewHeight);
            w.Int("number", number); w.Bool("on", on); w.Bool("locked", locked); w.D("twist", twist);
            w.Str("frozen", string.Join(",", frozenLayers.Select(h => h.ToString("X"))));
        }
        internal override void LoadFields(RecordReader r)
        {
            base.LoadFields(r);
            center = r.Pt("center"); width = r.D("width", 100); height = r.D("height", 100); viewCenter = r.Pt2("viewcenter"); viewHeight = r.D("viewheight", 100);
            number = r.Int("number", 0); on = r.Bool("on", true); locked = r.Bool("locked"); twist = r.D("twist");
            frozenLayers = r.Str("frozen", "").Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries).Select(x => r.MapHandle(Convert.ToInt64(x, 16))).ToList();
        }
    }

    public enum StandardScaleType { ScaleToFit = 0, CustomScale = 1, Scale1To1 = 2 }

    // ---------------- hatches ----------------

    public enum HatchPatternType { UserDefined = 0, PreDefined = 1, CustomDefined = 2 }
    [Flags] public enum HatchLoopTypes { Default = 0, External = 1, Polyline = 2, Derived = 4, Textbox = 8, Outermost = 16 }

    public sealed class Hatch : Entity
    {
        internal string patternName = "SOLID";
        internal HatchPatternType patternType = HatchPatternType.PreDefined;
        internal double patternScale = 1, patternAngle;
        internal bool associative;
        internal List<List<Point3d>> loops = new List<List<Point3d>>();
        public Hatch() { }
        public string PatternName { get { return patternName; } }
        public HatchPatternType PatternType { get { return patternType; } }
        public double PatternScale { get { return patternScale; } set { patternScale = value; } }
        public double PatternAngle { get { return patternAngle; } set { patternAngle = value; } }
        public bool Associative { get { return associative; } set { associative = value; } }
        public int NumberOfLoops { get { return loops.Count; } }
        public void SetHatchPattern(HatchPatternType type, string name) { patternType = type; patternName = name ?? ""; }
        public void AppendLoop(HatchLoopTypes loopType, ObjectIdCollection dbObjIds)
        {
            var pts = new List<Point3d>();
            foreach (ObjectId id in dbObjIds) { var e = id.Target as Entity; if (e != null) pts.AddRange(GeomUtil.OutlinePoints(e)); }
            loops.Add(pts);
        }
        internal void AppendLoop(IEnumerable<Entity> ents)
        {
            var pts = new List<Point3d>();
            foreach (var e in ents) pts.AddRange(GeomUtil.OutlinePoints(e));
            loops.Add(pts);
        }
        /// <summary>
        /// Does nothing, and no pattern lines are computed, while ZWCAD evaluates the hatch
        /// geometry from its loops.
        /// </summary>
        public void EvaluateHatch(bool underEstimateNumLines) { }
        public double Area { get { return loops.Count == 0 ? 0 : Math.Abs(GeomUtil.PolygonArea(loops[0])); } }
        internal override IEnumerable<Point3d> ExtentPoints() { return loops.SelectMany(l => l); }
        internal override void Transform(Matrix3d m) { foreach (var l in loops) for (int i = 0; i < l.Count; i++) l[i] = m.Apply(l[i]); }
        internal override void AfterClone(DBObject source) { loops = ((Hatch)source).loops.Select(l => new List<Point3d>(l)).ToList(); }
        internal override void SaveFields(RecordWriter w)
        {
            base.SaveFields(w); w.Str("pattern", patternName); w.D("scale", patternScale); w.D("angle", patternAngle);
            w.Str("loops", string.Join("|", loops.Select(l => string.Join(";", l.Select(p => RecordWriter.Num(p.X) + "," + RecordWriter.Num(p.Y) + "," + RecordWriter.Num(p.Z))))));
        }
        internal override void LoadFields(RecordReader r)
        {
            base.LoadFields(r); patternName = r.Str("pattern", "SOLID"); patternScale = r.D("scale", 1); patternAngle = r.D("angle");
            loops = r.Str("loops", "").Split(new[] { '|' }, StringSplitOptions.RemoveEmptyEntries)
                .Select(l => l.Split(';').Select(p => new Point3d(p.Split(',').Select(RecordReader.Num).ToArray())).ToList()).ToList();
        }
    }

    // ---------------- tables ----------------

    internal sealed class CellGrid : ICellGrid
    {
        internal Dictionary<string, string> text = new Dictionary<string, string>();
        internal Dictionary<string, double> height = new Dictionary<string, double>();
        internal Dictionary<string, int> align = new Dictionary<string, int>();
        public object Copy()
        {
            return new CellGrid { text = new Dictionary<string, string>(text), height = new Dictionary<string, double>(height), align = new Dictionary<string, int>(align) };
        }
    }

    public sealed class Table : Entity
    {
        internal Point3d position;
        internal int rows = 1, cols = 1;
        internal double rowHeight = 10, colWidth = 30;
        internal CellGrid cells = new CellGrid();
        public Table() { }
        public Point3d Position { get { return position; } set { position = value; } }
        public int NumRows { get { return rows; } set { rows = value; } }
        public int NumColumns { get { return cols; } set { cols = value; } }
        public void SetSize(int rows, int cols) { this.rows = rows; this.cols = cols; }
        internal static string Key(int r, int c) { return r + "," + c; }
        public string GetTextString(int row, int col) { string s; return cells.text.TryGetValue(Key(row, col), out s) ? s : ""; }
        public void SetTextString(int row, int col, string text) { Check(row, col); cells.text[Key(row, col)] = text ?? ""; }
        internal void Check(int row, int col) { if (row < 0 || col < 0 || row >= rows || col >= cols) throw new Runtime.Exception(ErrorStatus.InvalidInput, "cell " + row + "," + col); }
        internal override IEnumerable<Point3d> ExtentPoints() { yield return position; yield return position + new Vector3d(cols * colWidth, -rows * rowHeight, 0); }
        internal override void Transform(Matrix3d m) { position = m.Apply(position); }
        internal override void SaveFields(RecordWriter w)
        {
            base.SaveFields(w); w.Pt("position", position); w.Int("rows", rows); w.Int("cols", cols); w.D("rowheight", rowHeight); w.D("colwidth", colWidth);
            foreach (var kv in cells.text) w.Str("cell." + kv.Key, kv.Value);
        }
        internal override void LoadFields(RecordReader r)
        {
            base.LoadFields(r); position = r.Pt("position"); rows = r.Int("rows", 1); cols = r.Int("cols", 1); rowHeight = r.D("rowheight", 10); colWidth = r.D("colwidth", 30);
            cells = new CellGrid();
            foreach (var kv in r.WithPrefix("cell.")) cells.text[kv.Key] = Convert.ToString(kv.Value);
        }
    }

    // ---------------- multileaders ----------------

    public enum ContentType { NoneContent = 0, BlockContent = 1, MTextContent = 2, ToleranceContent = 3 }

    public sealed class MLeader : Entity
    {
        internal ContentType contentType = ContentType.MTextContent;
        internal MText mtext;
        internal long blockContent;
        internal Point3d blockPosition;
        internal double blockRotation;
        internal List<Point3d> leaderPoints = new List<Point3d>();
        internal long style;
        public MLeader() { }
        public ContentType ContentType { get { return contentType; } set { contentType = value; } }
        public MText MText { get { return mtext; } set { mtext = value; } }
        public ObjectId BlockContentId { get { return db == null ? ObjectId.Null : db.Id(blockContent); } set { blockContent = value.h; } }
        public Point3d BlockPosition { get { return blockPosition; } set { blockPosition = value; } }
        public double BlockRotation { get { return blockRotation; } set { blockRotation = value; } }
        public ObjectId MLeaderStyle { get { return db == null ? ObjectId.Null : db.Id(style); } set { style = value.h; } }
        /// <summary>
        /// All leader lines share one point list here. The new point is appended, and its position
        /// in that list is returned as the index, while ZWCAD creates a separate leader line.
        /// </summary>
        public int AddLeaderLine(Point3d point) { leaderPoints.Add(point); return leaderPoints.Count - 1; }
        /// <summary>
        /// Always returns 0 and creates nothing, while ZWCAD adds a new leader and returns its
        /// index.
        /// </summary>
        public int AddLeader() { return 0; }
        /// <summary>
        /// leaderLineIndex is ignored, and the point goes to the front of the single shared point
        /// list, while ZWCAD adds it to the named leader line.
        /// </summary>
        public void AddFirstVertex(int leaderLineIndex, Point3d point) { leaderPoints.Insert(0, point); }
        /// <summary>
        /// leaderLineIndex is ignored here as well, and the point is appended to the one shared
        /// list.
        /// </summary>
        public void AddLastVertex(int leaderLineIndex, Point3d point) { leaderPoints.Add(point); }
        internal override IEnumerable<Point3d> ExtentPoints()
        {
            foreach (var p in leaderPoints) yield return p;
            if (contentType == ContentType.BlockContent) yield return blockPosition;
            if (mtext != null) foreach (var p in mtext.ExtentPoints()) yield return p;
        }
        internal override void Transform(Matrix3d m)
        {
            for (int i = 0; i < leaderPoints.Count; i++) leaderPoints[i] = m.Apply(leaderPoints[i]);
            blockPosition = m.Apply(blockPosition);
            if (mtext != null) mtext.Transform(m);
        }
        internal override void OnAddedToDatabase() { base.OnAddedToDatabase(); if (style == 0) style = db.mleaderstyle; }
        internal override void PrepareForOtherDatabase(Entity source) { base.PrepareForOtherDatabase(source); style = 0; blockContent = 0; }
        internal override void SaveFields(RecordWriter w)
        {
            base.SaveFields(w); w.Int("content", (int)contentType); w.Pt("blockpos", blockPosition); w.D("blockrot", blockRotation);
            if (mtext != null) { w.Str("mtext", mtext.contents); w.Pt("mtextpos", mtext.location); w.D("mtextheight", mtext.height); }
            w.Str("points", string.Join(";", leaderPoints.Select(p => RecordWriter.Num(p.X) + "," + RecordWriter.Num(p.Y) + "," + RecordWriter.Num(p.Z))));
        }
        internal override void LoadFields(RecordReader r)
        {
            base.LoadFields(r); contentType = (ContentType)r.Int("content", 2); blockPosition = r.Pt("blockpos"); blockRotation = r.D("blockrot");
            if (r.Has("mtext")) mtext = new MText { contents = r.Str("mtext", ""), location = r.Pt("mtextpos"), height = r.D("mtextheight", 2.5) };
            leaderPoints = r.Str("points", "").Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries).Select(p => new Point3d(p.Split(',').Select(RecordReader.Num).ToArray())).ToList();
        }
    }
}
