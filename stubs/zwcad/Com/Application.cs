// Stand-in for the ZWCAD host's COM types (namespace ZWCAD): the application, its documents and the document.
// These are plain managed classes; each is a view of the stand-in's in-memory drawing (the same objects the
// managed ZwSoft.ZwCAD API works on). Points come back as Double() arrays; COM errors are COMExceptions.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using ZwSoft.ZwCAD.ApplicationServices;
using ZwSoft.ZwCAD.DatabaseServices;
using ZwSoft.ZwCAD.Geometry;
using ZwcadStandin;
using Doc = ZwSoft.ZwCAD.ApplicationServices.Document;
using App = ZwSoft.ZwCAD.ApplicationServices.Application;

namespace ZWCAD
{
    /// <summary>Conversions between COM variants and the drawing's values.</summary>
    internal static class V
    {
        internal static bool Missing(object o) { return o == null || o is Missing || o == Type.Missing || o is DBNull; }

        internal static Point3d Pt(object variant)
        {
            if (variant is Point3d) return (Point3d)variant;
            var a = variant as Array;
            if (a == null || a.Length < 2) throw Err("a point (array of 2 or 3 doubles) was expected");
            var d = a.Cast<object>().Select(x => Convert.ToDouble(x, CultureInfo.InvariantCulture)).ToArray();
            return new Point3d(d[0], d[1], d.Length > 2 ? d[2] : 0);
        }

        internal static double[] Doubles(object variant)
        {
            var a = variant as Array;
            if (a == null) throw Err("an array of doubles was expected");
            return a.Cast<object>().Select(x => Convert.ToDouble(x, CultureInfo.InvariantCulture)).ToArray();
        }

        internal static double[] Arr(Point3d p) { return new[] { p.X, p.Y, p.Z }; }
        internal static double[] Arr2(Point2d p) { return new[] { p.X, p.Y }; }

        internal static COMException Err(string message) { return new COMException(message, unchecked((int)0x80004005)); }
        internal static COMException Err(System.Exception inner) { return new COMException(inner.Message, unchecked((int)0x80004005)); }

        internal static T Call<T>(Func<T> f)
        {
            try { return f(); }
            catch (ZwSoft.ZwCAD.Runtime.Exception e) { throw Err(e); }
        }
        internal static void Call(Action f)
        {
            try { f(); }
            catch (ZwSoft.ZwCAD.Runtime.Exception e) { throw Err(e); }
        }

        /// <summary>Index of a COM collection: an integer position or a name.</summary>
        internal static bool IsIndex(object index, out int i)
        {
            i = -1;
            if (index is string) return false;
            if (index is IConvertible) { i = Convert.ToInt32(index, CultureInfo.InvariantCulture); return true; }
            return false;
        }

        internal static IEnumerable<DBObject> Objects(object objects)
        {
            if (objects == null) yield break;
            var single = objects as ZcadObject;
            if (single != null) { yield return single.obj; yield break; }
            var a = objects as IEnumerable;
            if (a == null) throw Err("an array of objects was expected");
            foreach (var o in a)
            {
                var z = o as ZcadObject;
                if (z == null) throw Err("not a drawing object: " + o);
                yield return z.obj;
            }
        }
    }

    /// <summary>Makes (and keeps) the COM object of a managed object.</summary>
    internal static class ComFactory
    {
        internal static object Wrap(DBObject o)
        {
            if (o == null) return null;
            if (o.comWrapper != null) return o.comWrapper;
            ZcadObject w;
            if (o is Line) w = new ZcadLine();
            else if (o is Arc) w = new ZcadArc();
            else if (o is Circle) w = new ZcadCircle();
            else if (o is Polyline) w = new ZcadLWPolyline();
            else if (o is Polyline2d) w = new ZcadPolyline();
            else if (o is DBPoint) w = new ZcadPoint();
            else if (o is AttributeDefinition) w = new ZcadAttribute();
            else if (o is AttributeReference) w = new ZcadAttributeReference();
            else if (o is DBText) w = new ZcadText();
            else if (o is MText) w = new ZcadMText();
            else if (o is BlockReference) w = new ZcadBlockReference();
            else if (o is RotatedDimension) w = new ZcadDimRotated();
            else if (o is AlignedDimension) w = new ZcadDimAligned();
            else if (o is Dimension) w = new ZcadDimension();
            else if (o is Viewport) w = new ZcadPViewport();
            else if (o is Hatch) w = new ZcadHatch();
            else if (o is Table) w = new ZcadTable();
            else if (o is Entity) w = new ZcadEntity();
            else if (o is BlockTableRecord)
            {
                var b = (BlockTableRecord)o;
                if (b.handle == b.db.modelSpace) w = new ZcadModelSpace();
                else if (b.IsLayout) w = new ZcadPaperSpace();
                else w = new ZcadBlock();
            }
            else if (o is LayerTableRecord) w = new ZcadLayer();
            else if (o is LinetypeTableRecord) w = new ZcadLinetype();
            else if (o is DimStyleTableRecord) w = new ZcadDimStyle();
            else if (o is TextStyleTableRecord) w = new ZcadTextStyle();
            else if (o is Layout) w = new ZcadLayout();
            else if (o is PlotSettings) w = new ZcadPlotConfiguration();
            else if (o is Group) w = new ZcadGroup();
            else w = new ZcadObject();
            w.obj = o;
            o.comWrapper = w;
            return w;
        }

        internal static T Wrap<T>(DBObject o) where T : class { return (T)Wrap(o); }
    }

    public class ZcadApplication
    {
        private static readonly ZcadApplication instance = new ZcadApplication();
        internal static ZcadApplication Instance { get { return instance; } }
        private readonly ZcadDocuments documents = new ZcadDocuments();
        private readonly ZcadPreferences preferences = new ZcadPreferences();
        private ZcadApplication() { Visible = true; Width = 1200; Height = 800; }

        public ZcadDocument ActiveDocument
        {
            get
            {
                var d = App.DocumentManager.MdiActiveDocument;
                if (d == null) throw V.Err("no active document");
                return ZcadDocument.For(d);
            }
            set { App.DocumentManager.MdiActiveDocument = value.doc; }
        }
        public ZcadDocuments Documents { get { return documents; } }
        public ZcadPreferences Preferences { get { return preferences; } }
        public ZcadApplication Application { get { return this; } }
        /// <summary>
        /// Only stored here, along with Width, Height, WindowLeft and WindowTop below, so setting
        /// them moves or shows nothing; in the real host they control the main window.
        /// </summary>
        public bool Visible { get; set; }
        public int Width { get; set; }
        public int Height { get; set; }
        public int WindowLeft { get; set; }
        public int WindowTop { get; set; }
        /// <summary>
        /// Fixed text in this stub; the real host's Caption is the title of its main window.
        /// </summary>
        public string Caption { get { return "ZWCAD+ 2015 (stand-in)"; } }
        public string Name { get { return "ZWCAD"; } }
        public string FullName { get { return System.IO.Path.Combine(Path, "ZWCAD.exe"); } }
        public string Path { get { return System.IO.Path.GetDirectoryName(typeof(ZcadApplication).Assembly.Location); } }
        /// <summary>
        /// Fixed in this stub; the real host's Version reports the build that is running.
        /// </summary>
        public string Version { get { return "2015.02"; } }
        /// <summary>
        /// Empty here; in the real host, Update redraws the application window.
        /// </summary>
        public void Update() { }
        public void Quit() { Host.QuitRequested = true; }
        public object Eval(string expression) { Host.Execute(App.DocumentManager.MdiActiveDocument, expression); return null; }

        /// <summary>Zoom to the drawing's extents (the view centre and height follow).</summary>
        public void ZoomAll() { ZoomExtents(); }
        public void ZoomExtents()
        {
            var d = ActiveDocument;
            var db = d.doc.Database;
            var min = db.TileMode || Convert.ToInt32(db.sysvars.Get("CVPORT")) > 1 ? db.Extmin : db.Pextmin;
            var max = db.TileMode || Convert.ToInt32(db.sysvars.Get("CVPORT")) > 1 ? db.Extmax : db.Pextmax;
            if (min.X > max.X) return;
            ZoomWindow(V.Arr(min), V.Arr(max));
        }
        public void ZoomWindow(object LowerLeft, object UpperRight)
        {
            var a = V.Pt(LowerLeft); var b = V.Pt(UpperRight);
            var ed = ActiveDocument.doc.Editor;
            var v = ed.GetCurrentView();
            v.CenterPoint = new Point2d((a.X + b.X) / 2, (a.Y + b.Y) / 2);
            double h = Math.Abs(b.Y - a.Y), w = Math.Abs(b.X - a.X);
            double ratio = v.Width / v.Height;
            v.Height = Math.Max(h, w / ratio);
            v.Width = v.Height * ratio;
            ed.SetCurrentView(v);
        }
        public void ZoomCenter(object Center, double Magnify)
        {
            var c = V.Pt(Center);
            var ed = ActiveDocument.doc.Editor;
            var v = ed.GetCurrentView();
            v.CenterPoint = new Point2d(c.X, c.Y);
            v.Height = Magnify;
            ed.SetCurrentView(v);
        }
        /// <summary>
        /// ScaleType is ignored, so every call divides the view height by scale as a relative zoom;
        /// in the real host, ScaleType chooses absolute, relative or paper-space-relative scaling.
        /// </summary>
        public void ZoomScaled(double scale, int ScaleType)
        {
            var ed = ActiveDocument.doc.Editor;
            var v = ed.GetCurrentView();
            v.Height /= scale;
            ed.SetCurrentView(v);
        }
        /// <summary>
        /// Does nothing in this stub, so the view is left as it is; the real host's ZoomPrevious
        /// goes back to the view shown before the last zoom.
        /// </summary>
        public void ZoomPrevious() { }
    }

    public class ZcadPreferences
    {
        private readonly ZcadPreferencesProfiles profiles = new ZcadPreferencesProfiles();
        public ZcadPreferencesProfiles Profiles { get { return profiles; } }
        public ZcadApplication Application { get { return ZcadApplication.Instance; } }
    }

    /// <summary>The profiles of the host (registry keys under ...\Profiles).</summary>
    public class ZcadPreferencesProfiles
    {
        public string ActiveProfile
        {
            get { return SupportPath.ProfileName; }
            set
            {
                using (var k = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(SupportPath.ProductKey + @"\Profiles"))
                    k.SetValue("", value ?? "");
            }
        }
        public void GetAllProfileNames(out object pNames)
        {
            var names = new List<string>();
            using (var k = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(SupportPath.ProductKey + @"\Profiles"))
                if (k != null) names.AddRange(k.GetSubKeyNames());
            if (names.Count == 0) names.Add(SupportPath.ProfileName);
            pNames = names.ToArray();
        }
    }

    public class ZcadDocuments : IEnumerable
    {
        internal ZcadDocuments() { }
        public int Count { get { return App.DocumentManager.Count; } }
        public ZcadApplication Application { get { return ZcadApplication.Instance; } }

        public ZcadDocument this[object Index]
        {
            get
            {
                int i;
                var docs = App.DocumentManager.docs;
                if (V.IsIndex(Index, out i))
                {
                    if (i < 0 || i >= docs.Count) throw V.Err("index out of range");
                    return ZcadDocument.For(docs[i]);
                }
                string n = Convert.ToString(Index);
                var d = docs.FirstOrDefault(x => string.Equals(System.IO.Path.GetFileName(x.Name), n, StringComparison.OrdinalIgnoreCase) || string.Equals(x.Name, n, StringComparison.OrdinalIgnoreCase));
                if (d == null) throw V.Err("no document " + n);
                return ZcadDocument.For(d);
            }
        }

        /// <summary>Opens a drawing file (stand-in format) and makes it the active document.</summary>
        public ZcadDocument Open(string Name, object ReadOnly = null, object Password = null)
        {
            bool ro = !V.Missing(ReadOnly) && Convert.ToBoolean(ReadOnly);
            return V.Call(() => ZcadDocument.For(App.DocumentManager.Open(Name, ro, V.Missing(Password) ? "" : Convert.ToString(Password))));
        }

        public ZcadDocument Add(object TemplateName = null)
        {
            return ZcadDocument.For(App.DocumentManager.Add(V.Missing(TemplateName) ? null : Convert.ToString(TemplateName)));
        }

        public void Close() { App.DocumentManager.CloseAll(); }

        public IEnumerator GetEnumerator()
        {
            return App.DocumentManager.docs.Select(d => (object)ZcadDocument.For(d)).ToList().GetEnumerator();
        }
    }

    public class ZcadDocument
    {
        internal readonly Doc doc;
        private readonly ZcadUtility utility;
        private readonly ZcadSelectionSets selectionSets;
        private static readonly Dictionary<Doc, ZcadDocument> cache = new Dictionary<Doc, ZcadDocument>();

        private ZcadDocument(Doc doc) { this.doc = doc; utility = new ZcadUtility(this); selectionSets = new ZcadSelectionSets(this); }

        internal static ZcadDocument For(Doc d)
        {
            lock (cache)
            {
                ZcadDocument z;
                if (!cache.TryGetValue(d, out z)) { z = new ZcadDocument(d); cache[d] = z; }
                return z;
            }
        }

        internal Database Db { get { return doc.Database; } }
        internal T Get<T>(long h) where T : DBObject { return (T)Db.GetByHandle(h); }

        public ZcadApplication Application { get { return ZcadApplication.Instance; } }
        public ZcadUtility Utility { get { return utility; } }
        public ZcadSelectionSets SelectionSets { get { return selectionSets; } }
        public ZcadModelSpace ModelSpace { get { return ComFactory.Wrap<ZcadModelSpace>(Get<BlockTableRecord>(Db.modelSpace)); } }
        public ZcadPaperSpace PaperSpace { get { return ComFactory.Wrap<ZcadPaperSpace>(Db.Get(((BlockTable)Db.Get(Db.BlockTableId))[BlockTableRecord.PaperSpace])); } }
        public ZcadBlocks Blocks { get { return new ZcadBlocks(this); } }
        public ZcadLayers Layers { get { return new ZcadLayers(this); } }
        public ZcadLinetypes Linetypes { get { return new ZcadLinetypes(this); } }
        public ZcadDimStyles DimStyles { get { return new ZcadDimStyles(this); } }
        public ZcadTextStyles TextStyles { get { return new ZcadTextStyles(this); } }
        public ZcadLayouts Layouts { get { return new ZcadLayouts(this); } }
        public ZcadGroups Groups { get { return new ZcadGroups(this); } }
        public ZcadPlotConfigurations PlotConfigurations { get { return new ZcadPlotConfigurations(this); } }

        /// <summary>Full path of the drawing file ("" while it is unsaved).</summary>
        public string FullName { get { return Db.Filename ?? ""; } }
        public string Name { get { return System.IO.Path.GetFileName(doc.Name); } }
        public string Path { get { return string.IsNullOrEmpty(Db.Filename) ? "" : System.IO.Path.GetDirectoryName(Db.Filename); } }
        public bool ReadOnly { get { return doc.IsReadOnly; } }
        /// <summary>
        /// Always false in this stub; in the real host, Saved is true when the drawing has no
        /// unsaved changes.
        /// </summary>
        public bool Saved { get { return false; } }
        public bool Active { get { return doc.IsActive; } }
        public ZcRegenType acActiveViewport { get { return ZcRegenType.zcActiveViewport; } }

        public object GetVariable(string Name)
        {
            var v = V.Call(() => Db.sysvars.Get(Name));
            if (v is Point3d) return V.Arr((Point3d)v);
            if (v is Point2d) return V.Arr2((Point2d)v);
            return v;
        }
        public void SetVariable(string Name, object Value) { V.Call(() => Db.sysvars.Set(Name, Value is Array ? (object)SysVarStore.ToPoint3d(Value) : Value)); }

        public void Activate() { App.DocumentManager.MdiActiveDocument = doc; }

        /// <summary>Runs the text as typed on the command line (registered commands and LISP functions run; other
        /// commands are reported as not available in the stand-in).</summary>
        public void SendCommand(string Command) { Host.Execute(doc, Command); }
        /// <summary>
        /// Runs the text at once, exactly as SendCommand does; the real host's PostCommand queues
        /// the input and runs it once the host is idle.
        /// </summary>
        public void PostCommand(string Command) { Host.Execute(doc, Command); }

        /// <summary>
        /// Empty here, so no viewport is regenerated, whatever WhichViewports says.
        /// </summary>
        public void Regen(ZcRegenType WhichViewports) { }

        public object HandleToObject(string Handle)
        {
            long h;
            if (!long.TryParse(Handle, NumberStyles.HexNumber, CultureInfo.InvariantCulture, out h)) throw V.Err("invalid handle " + Handle);
            var o = Db.GetByHandle(h);
            if (o == null || o.erased) throw V.Err("unknown handle " + Handle);
            return ComFactory.Wrap(o);
        }
        /// <summary>
        /// Reads ObjectID as a handle value and turns it into hex text, so an ID finds the object
        /// whose handle has that number; in the real host, an ObjectID is separate from the handle.
        /// </summary>
        public object ObjectIdToObject(long ObjectID) { return HandleToObject(ObjectID.ToString("X")); }

        public ZcadLayer ActiveLayer
        {
            get { return ComFactory.Wrap<ZcadLayer>(Get<LayerTableRecord>(Db.clayer)); }
            set { V.Call(() => { Db.Clayer = value.obj.Id; }); }
        }
        public ZcadDimStyle ActiveDimStyle
        {
            get { return ComFactory.Wrap<ZcadDimStyle>(Get<DimStyleTableRecord>(Db.dimstyle)); }
            set { V.Call(() => { Db.Dimstyle = value.obj.Id; }); }
        }
        public ZcadTextStyle ActiveTextStyle
        {
            get { return ComFactory.Wrap<ZcadTextStyle>(Get<TextStyleTableRecord>(Db.textstyle)); }
            set { Db.Textstyle = value.obj.Id; }
        }
        public ZcadLinetype ActiveLinetype
        {
            get { return ComFactory.Wrap<ZcadLinetype>(Get<LinetypeTableRecord>(Db.celtype)); }
            set { Db.Celtype = value.obj.Id; }
        }
        public ZcadLayout ActiveLayout
        {
            get { return ComFactory.Wrap<ZcadLayout>(DrawingModel.CurrentLayout(Db)); }
            set { V.Call(() => DrawingModel.SwitchLayout(Db, ((Layout)value.obj).name)); }
        }

        /// <summary>Model space while TILEMODE is 1 or a floating viewport is active; setting it enters or leaves the
        /// layout's floating viewport.</summary>
        public ZcActiveSpace ActiveSpace
        {
            get { return Db.TileMode || Convert.ToInt32(Db.sysvars.Get("CVPORT")) > 1 ? ZcActiveSpace.zcModelSpace : ZcActiveSpace.zcPaperSpace; }
            set
            {
                if (value == ZcActiveSpace.zcModelSpace) { if (!Db.TileMode) V.Call(() => doc.Editor.SwitchToModelSpace()); }
                else { if (Db.TileMode) V.Call(() => { Db.TileMode = false; }); else V.Call(() => doc.Editor.SwitchToPaperSpace()); }
            }
        }
        public bool MSpace
        {
            get { return !Db.TileMode && Convert.ToInt32(Db.sysvars.Get("CVPORT")) > 1; }
            set { if (Db.TileMode) throw V.Err("MSpace is not available in the Model layout"); V.Call(() => { if (value) doc.Editor.SwitchToModelSpace(); else doc.Editor.SwitchToPaperSpace(); }); }
        }
        public ZcadPViewport ActivePViewport
        {
            get
            {
                var l = DrawingModel.CurrentLayout(Db);
                if (l.modelType) throw V.Err("no paper space viewport in the Model layout");
                var vp = DrawingModel.ActiveViewport(Db) ?? DrawingModel.Viewports(Db, l).FirstOrDefault(v => v.on);
                if (vp == null) throw V.Err("the layout has no viewport");
                return ComFactory.Wrap<ZcadPViewport>(vp);
            }
            set { V.Call(() => DrawingModel.SetCvport(Db, ((Viewport)value.obj).number)); }
        }

        /// <summary>The pick-first selection (as a selection set named PICKFIRST).</summary>
        public ZcadSelectionSet PickfirstSelectionSet
        {
            get
            {
                var ss = new ZcadSelectionSet(this, "PICKFIRST");
                foreach (var id in doc.impliedSelection) { var e = Db.Get(id) as Entity; if (e != null && !e.erased) ss.Add(e); }
                return ss;
            }
        }

        /// <summary>Copies the objects into the owner (a block, model or paper space; default: their own owner).</summary>
        public object CopyObjects(object Objects, object Owner = null, object IdPairs = null)
        {
            // IdPairs is ignored and never filled; in the real host, it receives the pairs that
            // map source objects to their copies.
            var result = new List<object>();
            V.Call(() =>
            {
                var owner = V.Missing(Owner) ? null : (BlockTableRecord)((ZcadObject)Owner).obj;
                foreach (var o in V.Objects(Objects))
                {
                    var e = o as Entity;
                    if (e == null) throw V.Err("only entities can be copied");
                    var target = owner ?? (BlockTableRecord)e.db.Get(e.ownerId);
                    result.Add(ComFactory.Wrap(DrawingCopy.CopyEntity(e, target, null)));
                }
            });
            return result.ToArray();
        }

        public void Save()
        {
            if (string.IsNullOrEmpty(Db.Filename)) throw V.Err("the drawing has no file name; use SaveAs");
            V.Call(() => doc.Save(Db.Filename));
        }
        public void SaveAs(string FullFileName, object SaveAsType = null, object vSecurityParams = null) { V.Call(() => doc.Save(FullFileName)); }

        public void Close(object SaveChanges = null, object FileName = null)
        {
            bool save = !V.Missing(SaveChanges) && Convert.ToBoolean(SaveChanges);
            if (save)
            {
                string f = V.Missing(FileName) ? Db.Filename : Convert.ToString(FileName);
                if (!string.IsNullOrEmpty(f)) doc.Save(f);
            }
            doc.CloseAndDiscard();
        }

        public int WindowState { get; set; }
        public int Width { get; set; }
        public int Height { get; set; }
    }
}
