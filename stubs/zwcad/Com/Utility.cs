// Stand-in for the ZWCAD host's COM types (namespace ZWCAD): ZcadUtility - coordinate conversion, polar points and
// user input (answers come from the stand-in's command-line input; a cancelled input raises a COM error, as the host
// does).
using System;
using System.Globalization;
using System.Linq;
using ZwSoft.ZwCAD.DatabaseServices;
using ZwSoft.ZwCAD.Geometry;
using ZwcadStandin;

namespace ZWCAD
{
    public class ZcadUtility : IZcadUtility
    {
        private readonly ZcadDocument owner;
        /// <summary>
        /// The bits are stored and reset but never read, so zero, negative or empty answers are not
        /// refused as the host refuses them.
        /// </summary>
        private int initBits;
        private string initKeywords = "";
        internal ZcadUtility(ZcadDocument owner) { this.owner = owner; }

        private ZwSoft.ZwCAD.EditorInput.Editor Ed { get { return owner.doc.Editor; } }
        public ZcadApplication Application { get { return ZcadApplication.Instance; } }

        /// <summary>The point at the angle (radians, from the X axis) and distance from the given point.</summary>
        public object PolarPoint(object Point, double Angle, double Distance)
        {
            var p = V.Pt(Point);
            return new[] { p.X + Distance * Math.Cos(Angle), p.Y + Distance * Math.Sin(Angle), p.Z };
        }

        /// <summary>Angle of the line from StartPoint to EndPoint against the X axis, 0..2π.</summary>
        public double AngleFromXAxis(object StartPoint, object EndPoint)
        {
            return GeomUtil.PolarAngle(V.Pt(StartPoint), V.Pt(EndPoint));
        }

        /// <summary>Converts between WCS, UCS, DCS (the active view or viewport), paper space DCS and OCS (normal Z).
        /// With Displacement non-zero the values are a vector (no translation).</summary>
        public object TranslateCoordinates(object Point, ZcCoordinateSystem FromCoordSystem, ZcCoordinateSystem ToCoordSystem, int Displacement, object OCSNormal = null)
        {
            var p = V.Pt(Point);
            var toWcs = ToWorld(FromCoordSystem);
            var fromWcs = ToWorld(ToCoordSystem).Inverse();
            var m = fromWcs * toWcs;
            Point3d r;
            if (Displacement != 0) { var v = m.ApplyVector(p.GetAsVector()); r = new Point3d(v.X, v.Y, v.Z); }
            else r = m.Apply(p);
            return new[] { r.X, r.Y, r.Z };
        }

        /// <summary>The matrix from the coordinate system to WCS.</summary>
        private Matrix3d ToWorld(ZcCoordinateSystem cs)
        {
            var db = owner.Db;
            switch (cs)
            {
                case ZcCoordinateSystem.zcWorld:
                // OCS is treated as WCS and OCSNormal is ignored in this stub, unlike the host,
                // which derives the OCS from the given normal.
                case ZcCoordinateSystem.zcOCS:
                    return Matrix3d.Identity;
                case ZcCoordinateSystem.zcUCS:
                    return Ed.CurrentUserCoordinateSystem;
                case ZcCoordinateSystem.zcDisplayDCS:
                    {
                        var vp = DrawingModel.ActiveViewport(db);
                        double twist = vp != null ? vp.twist : Convert.ToDouble(db.sysvars.Get("VIEWTWIST"));
                        Point3d target = vp != null ? vp.viewTarget : Point3d.Origin;
                        return Matrix3d.Displacement(target.GetAsVector()) * Matrix3d.Rotation(-twist, Vector3d.ZAxis, Point3d.Origin);
                    }
                case ZcCoordinateSystem.zcPaperSpaceDCS:
                    {
                        // paper space display coordinates relate to the active floating viewport's model view:
                        // paper point = (dcs - view centre) * scale + viewport centre
                        var vp = DrawingModel.ActiveViewport(db);
                        if (vp == null) throw V.Err("paper space DCS needs an active floating viewport");
                        double s = vp.CustomScale;
                        var dcsToWorld = ToWorld(ZcCoordinateSystem.zcDisplayDCS);
                        var psToDcs = Matrix3d.Displacement(new Vector3d(vp.viewCenter.X, vp.viewCenter.Y, 0))
                                      * Matrix3d.Scaling(1 / s, Point3d.Origin)
                                      * Matrix3d.Displacement(new Vector3d(-vp.center.X, -vp.center.Y, 0));
                        return dcsToWorld * psToDcs;
                    }
            }
            throw V.Err("unknown coordinate system " + cs);
        }

        public void InitializeUserInput(int Bits, object KeyWordList = null)
        {
            initBits = Bits;
            initKeywords = V.Missing(KeyWordList) ? "" : Convert.ToString(KeyWordList);
        }

        private ZwSoft.ZwCAD.EditorInput.KeywordCollection TakeKeywords()
        {
            var k = new ZwSoft.ZwCAD.EditorInput.KeywordCollection();
            foreach (var w in initKeywords.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries)) k.Add(w);
            initKeywords = ""; initBits = 0;
            return k;
        }

        /// <summary>A point (WCS Double()); cancel or an empty answer raise a COM error.</summary>
        public object GetPoint(object Point = null, object Text = null)
        {
            var kw = TakeKeywords();
            Point3d? basePt = V.Missing(Point) ? (Point3d?)null : Ed.WcsToUcs(V.Pt(Point));
            var r = Ed.ReadPoint(V.Missing(Text) ? "" : Convert.ToString(Text), basePt, kw, false, false);
            if (r.Status == ZwSoft.ZwCAD.EditorInput.PromptStatus.Keyword) { keyword = r.StringResult; throw V.Err("User input is a keyword"); }
            if (r.Status != ZwSoft.ZwCAD.EditorInput.PromptStatus.OK) throw V.Err("User input was cancelled");
            return V.Arr(Ed.UcsToWcs(r.Value));
        }

        public object GetCorner(object Point, object Prompt = null) { return GetPoint(Point, Prompt); }

        private string keyword = "";
        public string GetInput() { return keyword; }

        /// <summary>A string (HasSpaces 0: ends at a space); cancel raises a COM error.</summary>
        public string GetString(int HasSpaces, object Prompt = null)
        {
            var r = Ed.GetString(new ZwSoft.ZwCAD.EditorInput.PromptStringOptions(V.Missing(Prompt) ? "" : Convert.ToString(Prompt)) { AllowSpaces = HasSpaces != 0 });
            if (r.Status != ZwSoft.ZwCAD.EditorInput.PromptStatus.OK) throw V.Err("User input was cancelled");
            return r.StringResult;
        }

        public string GetKeyword(object Prompt = null)
        {
            var o = new ZwSoft.ZwCAD.EditorInput.PromptKeywordOptions(V.Missing(Prompt) ? "" : Convert.ToString(Prompt));
            foreach (ZwSoft.ZwCAD.EditorInput.Keyword k in TakeKeywords()) o.Keywords.Add(k.GlobalName);
            o.AllowNone = true;
            var r = Ed.GetKeywords(o);
            if (r.Status == ZwSoft.ZwCAD.EditorInput.PromptStatus.Cancel) throw V.Err("User input was cancelled");
            return r.StringResult;
        }

        public double GetReal(object Prompt = null)
        {
            // Keywords from InitializeUserInput are discarded and not offered here, unlike the
            // host, where a keyword answer raises an error and GetInput then returns it.
            TakeKeywords();
            var r = Ed.GetDouble(V.Missing(Prompt) ? "" : Convert.ToString(Prompt));
            if (r.Status != ZwSoft.ZwCAD.EditorInput.PromptStatus.OK) throw V.Err("User input was cancelled");
            return r.Value;
        }

        public int GetInteger(object Prompt = null)
        {
            TakeKeywords();
            var r = Ed.GetInteger(V.Missing(Prompt) ? "" : Convert.ToString(Prompt));
            if (r.Status != ZwSoft.ZwCAD.EditorInput.PromptStatus.OK) throw V.Err("User input was cancelled");
            return r.Value;
        }

        public double GetDistance(object Point = null, object Prompt = null)
        {
            Point3d? b = V.Missing(Point) ? (Point3d?)null : Ed.WcsToUcs(V.Pt(Point));
            var r = Ed.ReadAngleOrDistance(V.Missing(Prompt) ? "" : Convert.ToString(Prompt), b, false);
            if (r.Status != ZwSoft.ZwCAD.EditorInput.PromptStatus.OK) throw V.Err("User input was cancelled");
            return r.Value;
        }

        public double GetAngle(object Point = null, object Prompt = null)
        {
            Point3d? b = V.Missing(Point) ? (Point3d?)null : Ed.WcsToUcs(V.Pt(Point));
            var r = Ed.ReadAngleOrDistance(V.Missing(Prompt) ? "" : Convert.ToString(Prompt), b, true);
            if (r.Status != ZwSoft.ZwCAD.EditorInput.PromptStatus.OK) throw V.Err("User input was cancelled");
            return r.Value;
        }

        /// <summary>Picks an entity (see the command-line syntax); Object gets the entity, PickedPoint the WCS point.
        /// Cancel or nothing found raise a COM error.</summary>
        public void GetEntity(out object Object, out object PickedPoint, object Prompt = null)
        {
            var r = Ed.GetEntity(V.Missing(Prompt) ? "" : Convert.ToString(Prompt));
            if (r.Status != ZwSoft.ZwCAD.EditorInput.PromptStatus.OK) throw V.Err("User input was cancelled or nothing was selected");
            Object = ComFactory.Wrap(owner.Db.Get(r.ObjectId));
            PickedPoint = V.Arr(Ed.UcsToWcs(r.PickedPoint));
        }

        public void Prompt(string Message) { Host.Write(Message); }

        /// <summary>
        /// All four ignore Unit and read or write plain decimals, with angles as decimal degrees,
        /// whereas the host parses and formats by the given unit type.
        /// </summary>
        public double DistanceToReal(string Distance, int Unit) { return double.Parse(Distance.Replace(',', '.'), CultureInfo.InvariantCulture); }
        public double AngleToReal(string Angle, int Unit) { return double.Parse(Angle.Replace(',', '.'), CultureInfo.InvariantCulture) * Math.PI / 180; }
        public string RealToString(double Value, int Unit, int Precision) { return Value.ToString("F" + Precision, CultureInfo.InvariantCulture); }
        public string AngleToString(double Angle, int Unit, int Precision) { return (Angle * 180 / Math.PI).ToString("F" + Precision, CultureInfo.InvariantCulture); }
    }
}
