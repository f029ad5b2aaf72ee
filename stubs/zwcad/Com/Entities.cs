// Stand-in for the ZWCAD host's COM types (namespace ZWCAD): drawing objects, entities and blocks (model space,
// paper space, block definitions) with their Add* methods. Each wraps the managed object of the same drawing.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Runtime.CompilerServices;
using ZwSoft.ZwCAD.Colors;
using ZwSoft.ZwCAD.DatabaseServices;
using ZwSoft.ZwCAD.Geometry;
using ZwcadStandin;

namespace ZWCAD
{
    public class ZcadObject : IZcadObject
    {
        internal DBObject obj;
        internal ZcadObject() { }

        internal void Touch() { if (obj != null && obj.db != null) obj.db.RaiseObjectModified(obj); }
        internal Database Db { get { return obj.db; } }

        public string Handle { get { return obj.Handle.ToString(); } }
        /// <summary>The host's class name (AcDbLine, AcDbPolyline, AcDbBlockReference, ...).</summary>
        public string ObjectName { get { return ZwSoft.ZwCAD.Runtime.RXObject.GetClass(obj.GetType()).Name; } }
        public long ObjectID { get { return obj.handle; } }
        public long OwnerID { get { return obj.ownerId.IsNull ? 0 : obj.ownerId.h; } }
        public ZcadApplication Application { get { return ZcadApplication.Instance; } }
        public ZcadDocument Document
        {
            get
            {
                var d = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.GetDocument(obj.db);
                if (d == null) throw V.Err("the object's drawing is not open as a document");
                return ZcadDocument.For(d);
            }
        }
        /// <summary>
        /// Always gives false in this stub, whatever the object holds; the ZWCAD COM property, like
        /// its AutoCAD counterpart, reports whether the object actually has an extension
        /// dictionary.
        /// </summary>
        public bool HasExtensionDictionary { get { return false; } }

        /// <summary>Erases the object.</summary>
        public virtual void Delete() { V.Call(() => obj.Erase()); }

        /// <summary>Extended data: Type codes (Short()) and values, the first pair (1001, application name).</summary>
        public void SetXData(object XDataType, object XDataValue)
        {
            var types = ((Array)XDataType).Cast<object>().Select(x => Convert.ToInt16(x, CultureInfo.InvariantCulture)).ToArray();
            var vals = ((Array)XDataValue).Cast<object>().ToArray();
            if (types.Length != vals.Length || types.Length == 0 || types[0] != 1001) throw V.Err("xdata must start with a 1001 application name and have as many values as types");
            var tv = new TypedValue[types.Length];
            for (int i = 0; i < types.Length; i++)
            {
                object v = vals[i];
                if (v is Array && types[i] >= 1010 && types[i] <= 1013) v = V.Pt(v);
                tv[i] = new TypedValue(types[i], v);
            }
            obj.XData = new ResultBuffer(tv);
            Touch();
        }

        /// <summary>The extended data of the application ("" = all) as Short() codes and Object() values; both stay
        /// Nothing when there is none.</summary>
        public void GetXData(string AppName, out object XDataType, out object XDataValue)
        {
            XDataType = null; XDataValue = null;
            var rb = string.IsNullOrEmpty(AppName) ? obj.XData : obj.GetXDataForApplication(AppName);
            if (rb == null) return;
            var a = rb.AsArray();
            XDataType = a.Select(t => t.TypeCode).ToArray();
            XDataValue = a.Select(t => t.Value is Point3d ? (object)V.Arr((Point3d)t.Value) : t.Value).ToArray();
        }
    }

    public class ZcadEntity : ZcadObject
    {
        internal Entity E { get { return (Entity)obj; } }

        public string Layer { get { return E.Layer; } set { V.Call(() => { E.Layer = value; }); Touch(); } }
        public string Linetype { get { return E.Linetype; } set { V.Call(() => { E.Linetype = value; }); Touch(); } }
        public double LinetypeScale { get { return E.ltscale; } set { E.ltscale = value; Touch(); } }
        public bool Visible { get { return E.visible; } set { E.visible = value; Touch(); } }
        public int Lineweight { get { return (int)E.lineWeight; } set { E.lineWeight = (LineWeight)value; Touch(); } }
        public string Material { get { return E.material; } set { E.material = value; } }
        public string EntityName { get { return ObjectName; } }
        public ZCAD_COLOR color
        {
            get { return (ZCAD_COLOR)E.color.ColorIndex; }
            set
            {
                short i = (short)value;
                V.Call(() => { E.Color = Color.FromColorIndex(i == 256 ? ColorMethod.ByLayer : i == 0 ? ColorMethod.ByBlock : ColorMethod.ByAci, i); });
                Touch();
            }
        }

        private void Apply(Matrix3d m) { V.Call(() => E.TransformBy(m)); Touch(); }

        public void Move(object FromPoint, object ToPoint) { Apply(Matrix3d.Displacement(V.Pt(FromPoint).GetVectorTo(V.Pt(ToPoint)))); }
        public void Rotate(object BasePoint, double RotationAngle) { Apply(Matrix3d.Rotation(RotationAngle, Vector3d.ZAxis, V.Pt(BasePoint))); }
        public void ScaleEntity(object BasePoint, double ScaleFactor)
        {
            if (ScaleFactor <= 0) throw V.Err("scale factor must be positive");
            Apply(Matrix3d.Scaling(ScaleFactor, V.Pt(BasePoint)));
        }
        /// <summary>4x4 transformation matrix (row major).</summary>
        public void TransformBy(object TransformationMatrix)
        {
            var a = (Array)TransformationMatrix;
            var m = Matrix3d.Identity;
            for (int r = 0; r < 4; r++) for (int c = 0; c < 4; c++) m[r, c] = Convert.ToDouble(a.GetValue(r, c));
            Apply(m);
        }

        /// <summary>A copy in the same block (model space, paper space or definition).</summary>
        public virtual object Copy()
        {
            return V.Call(() => ComFactory.Wrap(DrawingCopy.CopyEntity(E, (BlockTableRecord)E.db.Get(E.ownerId), null)));
        }

        /// <summary>A mirrored copy (about the line Point1-Point2, in the XY plane); the original stays.</summary>
        public object Mirror(object Point1, object Point2)
        {
            var p1 = V.Pt(Point1); var p2 = V.Pt(Point2);
            if (p1.DistanceTo(p2) < 1e-12) throw V.Err("the mirror line needs two different points");
            return V.Call(() =>
            {
                var m = Matrix3d.Mirroring(new Line3d(p1, p2));
                var c = DrawingCopy.CopyEntity(E, (BlockTableRecord)E.db.Get(E.ownerId), m);
                return ComFactory.Wrap(c);
            });
        }

        /// <summary>Lower-left and upper-right corners of the entity's extents (Double() each).</summary>
        public void GetBoundingBox(out object MinPoint, out object MaxPoint)
        {
            var b = E.BoundsOrNull();
            if (!b.HasValue) throw V.Err("the entity has no extents");
            MinPoint = V.Arr(b.Value.MinPoint);
            MaxPoint = V.Arr(b.Value.MaxPoint);
        }

        public void Highlight(bool HighlightFlag) { E.highlighted = HighlightFlag; }
        /// <summary>
        /// Does nothing in this stub; in the host, Update redraws the entity on screen with its
        /// current properties.
        /// </summary>
        public void Update() { }
        public void Erase() { Delete(); }

        /// <summary>Intersection points with another entity as a flat Double() of x,y,z triples (empty when none).</summary>
        public object IntersectWith(object IntersectObject, ZcExtendOption option)
        {
            var other = ((ZcadEntity)IntersectObject).E;
            var mode = option == ZcExtendOption.zcExtendThisEntity ? Intersect.ExtendThis : option == ZcExtendOption.zcExtendOtherEntity ? Intersect.ExtendArgument
                : option == ZcExtendOption.zcExtendBoth ? Intersect.ExtendBoth : Intersect.OnBothOperands;
            return GeomUtil.Intersections(E, other, mode).SelectMany(p => new[] { p.X, p.Y, p.Z }).ToArray();
        }

        internal object[] OffsetCurve(double Distance)
        {
            return V.Call(() =>
            {
                var owner = (BlockTableRecord)E.db.Get(E.ownerId);
                var result = new List<object>();
                foreach (var e in GeomUtil.Offset((Curve)E, Distance))
                {
                    owner.AppendEntity(e);
                    result.Add(ComFactory.Wrap(e));
                }
                return result.ToArray();
            });
        }

        internal object[] ExplodeEntity()
        {
            return V.Call(() =>
            {
                var owner = (BlockTableRecord)E.db.Get(E.ownerId);
                var parts = new DBObjectCollection();
                E.Explode(parts);
                var result = new List<object>();
                foreach (Entity e in parts) { owner.AppendEntity(e); result.Add(ComFactory.Wrap(e)); }
                return result.ToArray();
            });
        }
    }

    public class ZcadLine : ZcadEntity
    {
        internal Line L { get { return (Line)obj; } }
        public object StartPoint { get { return V.Arr(L.start); } set { L.start = V.Pt(value); Touch(); } }
        public object EndPoint { get { return V.Arr(L.end); } set { L.end = V.Pt(value); Touch(); } }
        public double Angle { get { return L.Angle; } }
        public double Length { get { return L.Length; } }
        public object Delta { get { var d = L.Delta; return new[] { d.X, d.Y, d.Z }; } }
        /// <summary>
        /// Always gives the world Z axis in this stub; the host's Line.Normal reports the line's
        /// own normal vector and can be set.
        /// </summary>
        public object Normal { get { return new[] { 0.0, 0.0, 1.0 }; } }
        /// <summary>
        /// Always reads 0, and the setter ignores its value in this stub; in the host, Thickness is
        /// stored on the line and changes its extrusion.
        /// </summary>
        public double Thickness { get { return 0; } set { } }
        public object Offset(double Distance) { return OffsetCurve(Distance); }
    }

    public class ZcadCircle : ZcadEntity
    {
        internal Circle C { get { return (Circle)obj; } }
        public object Center { get { return V.Arr(C.center); } set { C.center = V.Pt(value); Touch(); } }
        public double Radius { get { return C.radius; } set { V.Call(() => { C.Radius = value; }); Touch(); } }
        public double Diameter { get { return 2 * C.radius; } set { Radius = value / 2; } }
        public double Circumference { get { return C.Circumference; } }
        public double Area { get { return C.Area; } }
        public object Offset(double Distance) { return OffsetCurve(Distance); }
    }

    public class ZcadArc : ZcadEntity
    {
        internal Arc A { get { return (Arc)obj; } }
        public object Center { get { return V.Arr(A.center); } set { A.center = V.Pt(value); Touch(); } }
        public double Radius { get { return A.radius; } set { A.radius = value; Touch(); } }
        public double StartAngle { get { return A.startAngle; } set { A.StartAngle = value; Touch(); } }
        public double EndAngle { get { return A.endAngle; } set { A.EndAngle = value; Touch(); } }
        public object StartPoint { get { return V.Arr(A.StartPoint); } }
        public object EndPoint { get { return V.Arr(A.EndPoint); } }
        public double ArcLength { get { return A.Length; } }
        public double TotalAngle { get { return A.TotalAngle; } }
        public object Offset(double Distance) { return OffsetCurve(Distance); }
    }

    public class ZcadLWPolyline : ZcadEntity
    {
        internal Polyline P { get { return (Polyline)obj; } }

        /// <summary>Flat Double() of x,y pairs; setting it replaces the vertices (bulges of kept vertices stay).</summary>
        public object Coordinates
        {
            get { return P.vertices.SelectMany(v => new[] { v.Pt.X, v.Pt.Y }).ToArray(); }
            set
            {
                var d = V.Doubles(value);
                if (d.Length % 2 != 0) throw V.Err("coordinates must come in x,y pairs");
                var old = P.vertices;
                var nv = new List<PVertex>();
                for (int i = 0; i < d.Length / 2; i++)
                    nv.Add(new PVertex(new Point2d(d[2 * i], d[2 * i + 1]), i < old.Count ? old[i].Bulge : 0, i < old.Count ? old[i].StartWidth : 0, i < old.Count ? old[i].EndWidth : 0));
                P.vertices = nv;
                Touch();
            }
        }

        /// <summary>The vertex (Double() x,y) at the index.</summary>
        [IndexerName("Coordinate")]
        public object this[int Index]
        {
            get { if (Index < 0 || Index >= P.vertices.Count) throw V.Err("vertex index out of range"); return V.Arr2(P.vertices[Index].Pt); }
            set { if (Index < 0 || Index >= P.vertices.Count) throw V.Err("vertex index out of range"); var d = V.Doubles(value); P.SetPointAt(Index, new Point2d(d[0], d[1])); Touch(); }
        }

        public bool Closed { get { return P.closed; } set { P.closed = value; Touch(); } }
        public double Length { get { return P.Length; } }
        public double Area { get { return P.Area; } }
        public double Elevation { get { return P.elevation; } set { P.elevation = value; Touch(); } }
        public double ConstantWidth { get { return P.ConstantWidth; } set { P.ConstantWidth = value; Touch(); } }
        public double GetBulge(int Index) { return P.GetBulgeAt(Index); }
        public void SetBulge(int Index, double bulge) { P.SetBulgeAt(Index, bulge); Touch(); }
        public void AddVertex(int Index, object Point) { var d = V.Doubles(Point); P.AddVertexAt(Index, new Point2d(d[0], d[1]), 0, 0, 0); Touch(); }
        public object Offset(double Distance) { return OffsetCurve(Distance); }
        public object Explode() { return ExplodeEntity(); }
    }

    public class ZcadPolyline : ZcadEntity
    {
        internal Polyline2d P { get { return (Polyline2d)obj; } }
        /// <summary>Flat Double() of x,y,z triples.</summary>
        public object Coordinates
        {
            get { return P.points.SelectMany(p => new[] { p.X, p.Y, p.Z }).ToArray(); }
            set
            {
                var d = V.Doubles(value);
                if (d.Length % 3 != 0) throw V.Err("coordinates must come in x,y,z triples");
                var pts = new List<Point3d>();
                for (int i = 0; i < d.Length / 3; i++) pts.Add(new Point3d(d[3 * i], d[3 * i + 1], d[3 * i + 2]));
                while (P.bulges.Count < pts.Count) P.bulges.Add(0);
                while (P.bulges.Count > pts.Count) P.bulges.RemoveAt(P.bulges.Count - 1);
                P.points = pts;
                Touch();
            }
        }
        [IndexerName("Coordinate")]
        public object this[int Index]
        {
            get { return V.Arr(P.points[Index]); }
            set { P.points[Index] = V.Pt(value); Touch(); }
        }
        public bool Closed { get { return P.closed; } set { P.closed = value; Touch(); } }
        public double Length { get { return P.Length; } }
        public double Area { get { return P.Area; } }
        public double GetBulge(int Index) { return Index < P.bulges.Count ? P.bulges[Index] : 0; }
        public void SetBulge(int Index, double bulge) { while (P.bulges.Count <= Index) P.bulges.Add(0); P.bulges[Index] = bulge; Touch(); }
        public object Offset(double Distance) { return OffsetCurve(Distance); }
        public object Explode() { return ExplodeEntity(); }
    }

    public class ZcadPoint : ZcadEntity
    {
        internal DBPoint Pnt { get { return (DBPoint)obj; } }
        public object Coordinates { get { return V.Arr(Pnt.position); } set { Pnt.position = V.Pt(value); Touch(); } }
    }

    public class ZcadText : ZcadEntity
    {
        internal DBText T { get { return (DBText)obj; } }
        public string TextString { get { return T.text; } set { T.text = value ?? ""; Touch(); } }
        public object InsertionPoint { get { return V.Arr(T.position); } set { T.position = V.Pt(value); Touch(); } }
        public object TextAlignmentPoint { get { return V.Arr(T.alignment); } set { T.alignment = V.Pt(value); Touch(); } }
        public double Height { get { return T.height; } set { T.height = value; Touch(); } }
        public double Rotation { get { return T.rotation; } set { T.rotation = value; Touch(); } }
        public double ScaleFactor { get { return T.widthFactor; } set { T.widthFactor = value; Touch(); } }
        public string StyleName { get { return T.TextStyleName; } set { var r = ((SymbolTable)T.db.Get(T.db.TextStyleTableId)).Find(value); if (r == null) throw V.Err("no text style " + value); T.textStyle = r.handle; Touch(); } }
        /// <summary>
        /// Folds any value into the three horizontal modes with % 3, and the getter returns only
        /// that horizontal mode. The host's Alignment enumeration also covers aligned, fit and the
        /// vertical alignments (values up to 14), so a value such as 7 in the host is not the same
        /// as 1 here.
        /// </summary>
        public int Alignment { get { return (int)T.hmode; } set { T.hmode = (TextHorizontalMode)(value % 3); Touch(); } }
    }

    /// <summary>An attribute definition.</summary>
    public class ZcadAttribute : ZcadText
    {
        internal AttributeDefinition D { get { return (AttributeDefinition)obj; } }
        public string TagString { get { return D.tag; } set { D.Tag = value; Touch(); } }
        public string PromptString { get { return D.prompt; } set { D.prompt = value ?? ""; Touch(); } }
        public bool Invisible { get { return D.invisible; } set { D.invisible = value; Touch(); } }
        public bool Constant { get { return D.constant; } set { D.constant = value; Touch(); } }
        public bool Verify { get { return D.verifiable; } set { D.verifiable = value; Touch(); } }
        public bool Preset { get { return D.preset; } set { D.preset = value; Touch(); } }
        public ZcAttributeMode Mode
        {
            get { return (D.invisible ? ZcAttributeMode.zcAttributeModeInvisible : 0) | (D.constant ? ZcAttributeMode.zcAttributeModeConstant : 0) | (D.verifiable ? ZcAttributeMode.zcAttributeModeVerify : 0) | (D.preset ? ZcAttributeMode.zcAttributeModePreset : 0); }
            set { D.invisible = (value & ZcAttributeMode.zcAttributeModeInvisible) != 0; D.constant = (value & ZcAttributeMode.zcAttributeModeConstant) != 0; D.verifiable = (value & ZcAttributeMode.zcAttributeModeVerify) != 0; D.preset = (value & ZcAttributeMode.zcAttributeModePreset) != 0; Touch(); }
        }
    }

    public class ZcadAttributeReference : ZcadText
    {
        internal AttributeReference R { get { return (AttributeReference)obj; } }
        public string TagString { get { return R.tag; } set { R.Tag = value; Touch(); } }
        public bool Invisible { get { return R.invisible; } set { R.invisible = value; Touch(); } }
        public bool Constant { get { return R.constant; } }
    }

    public class ZcadMText : ZcadEntity
    {
        internal MText M { get { return (MText)obj; } }
        public string TextString { get { return M.contents; } set { M.contents = value ?? ""; Touch(); } }
        public object InsertionPoint { get { return V.Arr(M.location); } set { M.location = V.Pt(value); Touch(); } }
        public double Height { get { return M.height; } set { M.height = value; Touch(); } }
        public double Width { get { return M.width; } set { M.width = value; Touch(); } }
        public double Rotation { get { return M.rotation; } set { M.rotation = value; Touch(); } }
        public ZcAttachmentPoint AttachmentPoint { get { return (ZcAttachmentPoint)(int)M.attachment; } set { M.attachment = (AttachmentPoint)(int)value; Touch(); } }
    }

    public class ZcadBlockReference : ZcadEntity
    {
        internal BlockReference B { get { return (BlockReference)obj; } }
        /// <summary>The block's name; setting it points the insert at another block definition.</summary>
        public string Name
        {
            get { return B.Name; }
            set
            {
                var d = ((SymbolTable)B.db.Get(B.db.BlockTableId)).Find(value);
                if (d == null) throw V.Err("no block " + value);
                B.block = d.handle; Touch();
            }
        }
        /// <summary>
        /// Always returns the plain block name in this stub; the host's EffectiveName gives the
        /// originating block's name for anonymous (dynamic) block inserts, which may differ from
        /// Name.
        /// </summary>
        public string EffectiveName { get { return B.Name; } }
        public object InsertionPoint { get { return V.Arr(B.position); } set { B.Position = V.Pt(value); Touch(); } }
        public double Rotation { get { return B.rotation; } set { B.rotation = value; Touch(); } }
        public double XScaleFactor { get { return B.scale.X; } set { B.scale = new Scale3d(value, B.scale.Y, B.scale.Z); Touch(); } }
        public double YScaleFactor { get { return B.scale.Y; } set { B.scale = new Scale3d(B.scale.X, value, B.scale.Z); Touch(); } }
        public double ZScaleFactor { get { return B.scale.Z; } set { B.scale = new Scale3d(B.scale.X, B.scale.Y, value); Touch(); } }
        public double XEffectiveScaleFactor { get { return XScaleFactor; } set { XScaleFactor = value; } }
        public double YEffectiveScaleFactor { get { return YScaleFactor; } set { YScaleFactor = value; } }
        /// <summary>
        /// Always gives false in this stub; the host returns true for inserts of dynamic blocks.
        /// </summary>
        public bool IsDynamicBlock { get { return false; } }
        /// <summary>
        /// Always gives the world Z axis here, while the host reports the insert's own normal.
        /// </summary>
        public object Normal { get { return new[] { 0.0, 0.0, 1.0 }; } }
        public bool HasAttributes { get { return B.Attributes().Any(a => !a.constant); } }

        /// <summary>The insert's attributes (ZcadAttributeReference) as an Object() array (empty when none).</summary>
        public object GetAttributes() { return B.Attributes().Where(a => !a.constant).Select(ComFactory.Wrap).ToArray(); }
        public object GetConstantAttributes()
        {
            var d = B.Definition;
            if (d == null) return new object[0];
            return d.Entities().OfType<AttributeDefinition>().Where(a => a.constant).Select(ComFactory.Wrap).ToArray();
        }
        public object Explode() { return ExplodeEntity(); }
    }

    public class ZcadDimension : ZcadEntity
    {
        internal Dimension Dm { get { return (Dimension)obj; } }
        public double Measurement { get { return Dm.Measurement; } }
        public string TextOverride { get { return Dm.dimText; } set { Dm.dimText = value ?? ""; Touch(); } }
        public string StyleName { get { return Dm.DimensionStyleName; } set { V.Call(() => { Dm.DimensionStyleName = value; }); Touch(); } }
        public object TextPosition { get { return V.Arr(Dm.TextPosition); } set { Dm.TextPosition = V.Pt(value); Touch(); } }
        public double TextRotation { get { return Dm.textRotation; } set { Dm.textRotation = value; Touch(); } }
        /// <summary>
        /// The setter ignores its value in this stub, so the overall dimension scale cannot be
        /// changed; in the host, ScaleFactor is writable and rescales the dimension.
        /// </summary>
        public double ScaleFactor { get { return Dm.Dimscale; } set { } }
    }

    public class ZcadDimRotated : ZcadDimension
    {
        internal RotatedDimension Rd { get { return (RotatedDimension)obj; } }
        public double Rotation { get { return Rd.rotation; } set { Rd.rotation = value; Touch(); } }
    }

    public class ZcadDimAligned : ZcadDimension
    {
        internal AlignedDimension Ad { get { return (AlignedDimension)obj; } }
        public object ExtLine1Point { get { return V.Arr(Ad.xline1); } set { Ad.xline1 = V.Pt(value); Touch(); } }
        public object ExtLine2Point { get { return V.Arr(Ad.xline2); } set { Ad.xline2 = V.Pt(value); Touch(); } }
    }

    public class ZcadPViewport : ZcadEntity
    {
        internal Viewport Vp { get { return (Viewport)obj; } }
        /// <summary>Paper units per model unit.</summary>
        public double CustomScale { get { return Vp.CustomScale; } set { V.Call(() => { Vp.CustomScale = value; }); Touch(); } }
        public object Center { get { return V.Arr(Vp.center); } set { Vp.center = V.Pt(value); Touch(); } }
        public double Width { get { return Vp.width; } set { Vp.width = value; Touch(); } }
        public double Height { get { return Vp.height; } set { Vp.height = value; Touch(); } }
        public bool DisplayLocked { get { return Vp.locked; } set { Vp.locked = value; Touch(); } }
        public bool ViewportOn { get { return Vp.on; } set { Vp.on = value; Touch(); } }
        public double TwistAngle { get { return Vp.twist; } set { Vp.twist = value; Touch(); } }
        public void Display(bool bStatus) { Vp.on = bStatus; Touch(); }
    }

    public class ZcadHatch : ZcadEntity
    {
        internal Hatch H { get { return (Hatch)obj; } }
        public string PatternName { get { return H.patternName; } }
        public double PatternScale { get { return H.patternScale; } set { H.patternScale = value; Touch(); } }
        public double PatternAngle { get { return H.patternAngle; } set { H.patternAngle = value; Touch(); } }
        public bool AssociativeHatch { get { return H.associative; } set { H.associative = value; } }
        public void SetPattern(int PatternType, string PatternName) { H.SetHatchPattern((HatchPatternType)PatternType, PatternName); Touch(); }
        /// <summary>The outer boundary from the given closed entities.</summary>
        public void AppendOuterLoop(object ObjectArray) { H.AppendLoop(V.Objects(ObjectArray).OfType<Entity>()); Touch(); }
        /// <summary>
        /// Adds the loop exactly as AppendOuterLoop does in this stub, with no distinction between
        /// outer and inner boundaries; the host records inner loops as islands within the outer
        /// boundary.
        /// </summary>
        public void AppendInnerLoop(object ObjectArray) { H.AppendLoop(V.Objects(ObjectArray).OfType<Entity>()); Touch(); }
        /// <summary>
        /// Does nothing in this stub; in the host, Evaluate computes the hatch fill after loops or
        /// pattern settings change.
        /// </summary>
        public void Evaluate() { }
        public double Area { get { return H.Area; } }
    }

    public class ZcadTable : ZcadEntity
    {
        internal Table T { get { return (Table)obj; } }
        public int Rows { get { return T.rows; } set { T.rows = value; Touch(); } }
        public int Columns { get { return T.cols; } set { T.cols = value; Touch(); } }
        public object InsertionPoint { get { return V.Arr(T.position); } set { T.position = V.Pt(value); Touch(); } }
        public void SetText(int row, int col, string pStr) { V.Call(() => T.SetTextString(row, col, pStr)); Touch(); }
        public string GetText(int row, int col) { return T.GetTextString(row, col); }
        public void SetCellAlignment(int row, int col, ZcCellAlignment cellAlignment) { V.Call(() => T.Check(row, col)); T.cells.align[Table.Key(row, col)] = (int)cellAlignment; }
        public ZcCellAlignment GetCellAlignment(int row, int col) { int a; return T.cells.align.TryGetValue(Table.Key(row, col), out a) ? (ZcCellAlignment)a : ZcCellAlignment.zcTopLeft; }
        public void SetCellTextHeight(int row, int col, double TextHeight) { V.Call(() => T.Check(row, col)); T.cells.height[Table.Key(row, col)] = TextHeight; }
        public double GetCellTextHeight(int row, int col) { double h; return T.cells.height.TryGetValue(Table.Key(row, col), out h) ? h : 2.5; }
        /// <summary>
        /// Only checks the cell position and ignores CellType in this stub; the host sets the
        /// cell's type, for example text or block.
        /// </summary>
        public void SetCellType(int row, int col, ZcCellType CellType) { V.Call(() => T.Check(row, col)); }
        /// <summary>
        /// Ignores col and sets one width shared by every column in this stub; the host changes
        /// only the width of the given column.
        /// </summary>
        public void SetColumnWidth(int col, double Width) { T.colWidth = Width; Touch(); }
        /// <summary>
        /// Ignores row and sets one height shared by every row in this stub; the host changes only
        /// the given row's height.
        /// </summary>
        public void SetRowHeight(int row, double Height) { T.rowHeight = Height; Touch(); }
    }

    // ---------------- blocks ----------------

    /// <summary>What model space, paper space and block definitions have in common (COM interface).</summary>
    public interface IZcadBlock : IEnumerable
    {
        string Name { get; }
        int Count { get; }
    }

    public interface IZcadModelSpace : IZcadBlock
    {
        ZcadBlockReference InsertBlock(object InsertionPoint, string BlockName, double Xscale, double Yscale, double Zscale, double Rotation, object Password = null);
    }

    public class ZcadBlock : ZcadObject, IZcadBlock
    {
        internal BlockTableRecord Btr { get { return (BlockTableRecord)obj; } }

        public string Name { get { return Btr.Name; } set { V.Call(() => { Btr.Name = value; }); } }
        public int Count { get { return Btr.Entities().Count(); } }
        public object Origin { get { return V.Arr(Btr.origin); } set { Btr.origin = V.Pt(value); Touch(); } }
        public bool IsLayout { get { return Btr.IsLayout; } }
        /// <summary>
        /// Always gives false in this stub; the host reports true for external-reference blocks.
        /// </summary>
        public bool IsXRef { get { return false; } }
        public ZcadLayout Layout { get { var l = Btr.db.GetByHandle(Btr.layout) as Layout; return l == null ? null : ComFactory.Wrap<ZcadLayout>(l); } }

        public ZcadEntity this[object Index]
        {
            get
            {
                int i;
                if (!V.IsIndex(Index, out i)) throw V.Err("a block item needs an index");
                var list = Btr.Entities().ToList();
                if (i < 0 || i >= list.Count) throw V.Err("index " + i + " out of range");
                return ComFactory.Wrap<ZcadEntity>(list[i]);
            }
        }
        public IEnumerator GetEnumerator() { return Btr.Entities().Select(ComFactory.Wrap).ToList().GetEnumerator(); }

        public override void Delete()
        {
            if (Btr.IsLayout) throw V.Err("a layout block cannot be deleted");
            if (Btr.GetBlockReferenceIds(true, false).Count > 0) throw V.Err("the block is referenced");
            base.Delete();
        }

        private T Append<T>(Entity e) where T : class
        {
            return V.Call(() =>
            {
                e.SetDatabaseDefaults(Btr.db);
                Btr.AppendEntity(e);
                return (T)ComFactory.Wrap(e);
            });
        }

        public ZcadLine AddLine(object StartPoint, object EndPoint) { return Append<ZcadLine>(new Line(V.Pt(StartPoint), V.Pt(EndPoint))); }
        public ZcadCircle AddCircle(object Center, double Radius)
        {
            if (Radius <= 0) throw V.Err("radius must be positive");
            return Append<ZcadCircle>(new Circle(V.Pt(Center), Vector3d.ZAxis, Radius));
        }
        /// <summary>Counter-clockwise arc, angles in radians.</summary>
        public ZcadArc AddArc(object Center, double Radius, double StartAngle, double EndAngle) { return Append<ZcadArc>(new Arc(V.Pt(Center), Radius, StartAngle, EndAngle)); }
        public ZcadPoint AddPoint(object Point) { return Append<ZcadPoint>(new DBPoint(V.Pt(Point))); }

        /// <summary>Lightweight polyline from a flat Double() of x,y pairs.</summary>
        public ZcadLWPolyline AddLightWeightPolyline(object VerticesList)
        {
            var d = V.Doubles(VerticesList);
            if (d.Length < 4 || d.Length % 2 != 0) throw V.Err("AddLightWeightPolyline needs at least two x,y pairs");
            var pl = new Polyline();
            for (int i = 0; i < d.Length / 2; i++) pl.AddVertexAt(i, new Point2d(d[2 * i], d[2 * i + 1]), 0, 0, 0);
            return Append<ZcadLWPolyline>(pl);
        }

        /// <summary>2D polyline from a flat Double() of x,y,z triples.</summary>
        public ZcadPolyline AddPolyline(object VerticesList)
        {
            var d = V.Doubles(VerticesList);
            if (d.Length < 6 || d.Length % 3 != 0) throw V.Err("AddPolyline needs at least two x,y,z triples");
            var pl = new Polyline2d();
            for (int i = 0; i < d.Length / 3; i++) { pl.points.Add(new Point3d(d[3 * i], d[3 * i + 1], d[3 * i + 2])); pl.bulges.Add(0); }
            return Append<ZcadPolyline>(pl);
        }

        public ZcadText AddText(string TextString, object InsertionPoint, double Height)
        {
            return Append<ZcadText>(new DBText { text = TextString ?? "", position = V.Pt(InsertionPoint), alignment = V.Pt(InsertionPoint), height = Height });
        }

        public ZcadMText AddMText(object InsertionPoint, double Width, string Text)
        {
            return Append<ZcadMText>(new MText { location = V.Pt(InsertionPoint), width = Width, contents = Text ?? "", height = Convert.ToDouble(Btr.db.sysvars.Get("TEXTSIZE")) });
        }

        /// <summary>An attribute definition (in a block definition).</summary>
        public ZcadAttribute AddAttribute(double Height, ZcAttributeMode Mode, string Prompt, object InsertionPoint, string Tag, string Value)
        {
            var a = new AttributeDefinition { height = Height, prompt = Prompt ?? "", position = V.Pt(InsertionPoint), alignment = V.Pt(InsertionPoint), text = Value ?? "" };
            a.Tag = Tag;
            a.invisible = (Mode & ZcAttributeMode.zcAttributeModeInvisible) != 0;
            a.constant = (Mode & ZcAttributeMode.zcAttributeModeConstant) != 0;
            a.verifiable = (Mode & ZcAttributeMode.zcAttributeModeVerify) != 0;
            a.preset = (Mode & ZcAttributeMode.zcAttributeModePreset) != 0;
            if (string.IsNullOrEmpty(a.tag)) throw V.Err("an attribute needs a tag");
            return Append<ZcadAttribute>(a);
        }

        /// <summary>Linear dimension measured along RotationAngle (radians) between the two extension line points.</summary>
        public ZcadDimRotated AddDimRotated(object ExtLine1Point, object ExtLine2Point, object DimLineLocation, double RotationAngle)
        {
            return Append<ZcadDimRotated>(new RotatedDimension { xline1 = V.Pt(ExtLine1Point), xline2 = V.Pt(ExtLine2Point), dimLine = V.Pt(DimLineLocation), rotation = RotationAngle });
        }

        public ZcadDimAligned AddDimAligned(object ExtLine1Point, object ExtLine2Point, object TextPosition)
        {
            var d = new AlignedDimension { xline1 = V.Pt(ExtLine1Point), xline2 = V.Pt(ExtLine2Point), dimLine = V.Pt(TextPosition) };
            return Append<ZcadDimAligned>(d);
        }

        public ZcadTable AddTable(object InsertionPoint, int NumRows, int NumColumns, double RowHeight, double ColWidth)
        {
            if (NumRows < 1 || NumColumns < 1) throw V.Err("a table needs at least one row and column");
            return Append<ZcadTable>(new Table { position = V.Pt(InsertionPoint), rows = NumRows, cols = NumColumns, rowHeight = RowHeight, colWidth = ColWidth });
        }

        public ZcadHatch AddHatch(int PatternType, string PatternName, bool Associativity, object HatchObjectType = null)
        {
            var h = new Hatch { associative = Associativity };
            h.SetHatchPattern((HatchPatternType)PatternType, PatternName);
            h.patternScale = Convert.ToDouble(Btr.db.sysvars.Get("HPSCALE"));
            return Append<ZcadHatch>(h);
        }

        /// <summary>Inserts a block: a block of the drawing by name, or a drawing file (path or file name found on
        /// the support path; its name without ".dwg" becomes the block name, an existing block of that name is used).
        /// The insert gets the block's (non-constant) attributes with their default values.</summary>
        public ZcadBlockReference InsertBlock(object InsertionPoint, string BlockName, double Xscale, double Yscale, double Zscale, double Rotation, object Password = null)
        {
            return V.Call(() =>
            {
                var db = Btr.db;
                var bt = (BlockTable)db.Get(db.BlockTableId);
                string name = BlockName;
                BlockTableRecord def = null;
                bool isFile = name.IndexOfAny(new[] { '\\', '/' }) >= 0 || name.EndsWith(".dwg", StringComparison.OrdinalIgnoreCase);
                if (isFile)
                {
                    string blockName = SymbolUtilityServices.GetBlockNameFromInsertPathName(name);
                    def = bt.Find(blockName) as BlockTableRecord;
                    if (def == null)
                    {
                        string path = SupportPath.Find(name.EndsWith(".dwg", StringComparison.OrdinalIgnoreCase) ? name : name + ".dwg", db);
                        if (path == null) throw V.Err("file not found: " + name);
                        var src = new Database(false, true);
                        src.ReadDwgFile(path, System.IO.FileShare.Read, true, "");
                        def = (BlockTableRecord)db.Get(db.Insert(blockName, src, true));
                    }
                }
                else
                {
                    def = bt.Find(name) as BlockTableRecord;
                    if (def == null)
                    {
                        string path = SupportPath.Find(name + ".dwg", db);
                        if (path == null) throw V.Err("no block " + name);
                        var src = new Database(false, true);
                        src.ReadDwgFile(path, System.IO.FileShare.Read, true, "");
                        def = (BlockTableRecord)db.Get(db.Insert(name, src, true));
                    }
                }
                var br = new BlockReference(V.Pt(InsertionPoint), def.Id) { ScaleFactors = new Scale3d(Xscale, Yscale, Zscale), Rotation = Rotation };
                br.SetDatabaseDefaults(db);
                Btr.AppendEntity(br);
                var m = br.BlockTransform;
                foreach (var ad in def.Entities().OfType<AttributeDefinition>().Where(a => !a.constant).ToList())
                {
                    var ar = new AttributeReference();
                    ar.SetAttributeFromBlock(ad, m);
                    br.AttributeCollection.AppendAttribute(ar);
                }
                return ComFactory.Wrap<ZcadBlockReference>(br);
            });
        }
    }

    public class ZcadModelSpace : ZcadBlock, IZcadModelSpace
    {
    }

    public class ZcadPaperSpace : ZcadBlock, IZcadPaperSpace
    {
        ZcadEntity IZcadPaperSpace.Item(object Index) { return this[Index]; }

        /// <summary>A floating viewport (centre, width, height in paper units) showing model space at scale 1.</summary>
        public ZcadPViewport AddPViewport(object Center, double Width, double Height)
        {
            return V.Call(() =>
            {
                var vp = new Viewport { center = V.Pt(Center), width = Width, height = Height, viewHeight = Height };
                vp.SetDatabaseDefaults(Btr.db);
                Btr.AppendEntity(vp);
                return ComFactory.Wrap<ZcadPViewport>(vp);
            });
        }
    }
}
