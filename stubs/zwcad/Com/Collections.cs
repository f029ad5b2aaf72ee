// Stand-in for the ZWCAD host's COM types (namespace ZWCAD): the named collections of a document (blocks, layers,
// linetypes, dimension/text styles, layouts and page setups, groups, selection sets) and their items.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using ZwSoft.ZwCAD.Colors;
using ZwSoft.ZwCAD.DatabaseServices;
using ZwSoft.ZwCAD.Geometry;
using ZwcadStandin;

namespace ZWCAD
{
    /// <summary>Common base of the table collections: Item by index or name, Count, For Each.</summary>
    public abstract class ZcadTableCollection<TItem> : IEnumerable where TItem : class
    {
        internal readonly ZcadDocument owner;
        internal ZcadTableCollection(ZcadDocument owner) { this.owner = owner; }
        internal abstract IList<DBObject> Items();
        internal abstract DBObject Find(string name);
        public int Count { get { return Items().Count; } }
        public ZcadDocument Document { get { return owner; } }
        public ZcadApplication Application { get { return ZcadApplication.Instance; } }
        public TItem this[object Index]
        {
            get
            {
                int i;
                if (V.IsIndex(Index, out i))
                {
                    var list = Items();
                    if (i < 0 || i >= list.Count) throw V.Err("index " + i + " out of range");
                    return (TItem)ComFactory.Wrap(list[i]);
                }
                var o = Find(Convert.ToString(Index, CultureInfo.InvariantCulture));
                if (o == null) throw V.Err("key not found: " + Index);
                return (TItem)ComFactory.Wrap(o);
            }
        }
        public IEnumerator GetEnumerator() { return Items().Select(ComFactory.Wrap).ToList().GetEnumerator(); }
    }

    public abstract class ZcadSymbolCollection<TItem> : ZcadTableCollection<TItem> where TItem : class
    {
        internal ZcadSymbolCollection(ZcadDocument owner) : base(owner) { }
        internal abstract SymbolTable Table { get; }
        internal override IList<DBObject> Items() { return Table.Records().Cast<DBObject>().ToList(); }
        internal override DBObject Find(string name) { return Table.Find(name); }
    }

    // ---------------- blocks ----------------

    public class ZcadBlocks : ZcadSymbolCollection<ZcadBlock>
    {
        internal ZcadBlocks(ZcadDocument owner) : base(owner) { }
        internal override SymbolTable Table { get { return (SymbolTable)owner.Db.Get(owner.Db.BlockTableId); } }

        /// <summary>A new (empty) block definition with the base point; an existing one of that name is returned.</summary>
        public ZcadBlock Add(object InsertionPoint, string Name)
        {
            return V.Call(() =>
            {
                var existing = Table.Find(Name) as BlockTableRecord;
                if (existing != null) return ComFactory.Wrap<ZcadBlock>(existing);
                var b = new BlockTableRecord { Name = Name, Origin = V.Pt(InsertionPoint) };
                Table.Add(b);
                return ComFactory.Wrap<ZcadBlock>(b);
            });
        }
    }

    // ---------------- layers ----------------

    public class ZcadLayers : ZcadSymbolCollection<ZcadLayer>
    {
        internal ZcadLayers(ZcadDocument owner) : base(owner) { }
        internal override SymbolTable Table { get { return (SymbolTable)owner.Db.Get(owner.Db.LayerTableId); } }

        /// <summary>A new layer (colour 7, Continuous); an existing layer of that name is returned.</summary>
        public ZcadLayer Add(string Name)
        {
            return V.Call(() =>
            {
                var existing = Table.Find(Name);
                if (existing != null) return ComFactory.Wrap<ZcadLayer>(existing);
                var l = new LayerTableRecord { Name = Name };
                Table.Add(l);
                return ComFactory.Wrap<ZcadLayer>(l);
            });
        }
        /// <summary>
        /// Empty here; in the real host, this computes the layer usage data. The Used property here
        /// is always recomputed from the drawing, so nothing needs to be generated first.
        /// </summary>
        public void GenerateUsageData() { }
    }

    public class ZcadLayer : ZcadObject
    {
        internal LayerTableRecord L { get { return (LayerTableRecord)obj; } }
        public string Name { get { return L.Name; } set { V.Call(() => { L.Name = value; }); Touch(); } }
        public bool LayerOn { get { return !L.isOff; } set { L.isOff = !value; Touch(); } }
        /// <summary>Freezing the current layer is refused as the host does.</summary>
        public bool Freeze { get { return L.isFrozen; } set { V.Call(() => { L.IsFrozen = value; }); Touch(); } }
        public bool Lock { get { return L.isLocked; } set { L.isLocked = value; Touch(); } }
        public bool Plottable { get { return L.isPlottable; } set { L.isPlottable = value; Touch(); } }
        public bool ViewportDefault { get { return L.vpDefault; } set { L.vpDefault = value; Touch(); } }
        public string Description { get { return L.description; } set { L.description = value ?? ""; Touch(); } }
        public ZCAD_COLOR color
        {
            get { return (ZCAD_COLOR)L.color.ColorIndex; }
            set { V.Call(() => { L.Color = Color.FromColorIndex(ColorMethod.ByAci, (short)value); }); Touch(); }
        }
        public string Linetype
        {
            get { var r = L.db.GetByHandle(L.linetype) as SymbolTableRecord; return r == null ? "Continuous" : r.Name; }
            set
            {
                var r = ((LinetypeTable)L.db.Get(L.db.LinetypeTableId)).Find(value);
                if (r == null) throw V.Err("linetype not loaded: " + value);
                L.linetype = r.handle; Touch();
            }
        }
        public int Lineweight { get { return (int)L.lineWeight; } set { L.lineWeight = (LineWeight)value; Touch(); } }
        public bool Used { get { return L.db.objects.Values.OfType<Entity>().Any(e => !e.erased && e.layer == L.handle); } }

        /// <summary>Deletes the layer; layer 0, the current layer and layers in use are refused.</summary>
        public override void Delete()
        {
            if (Used) throw V.Err("the layer is in use");
            base.Delete();
        }
    }

    // ---------------- linetypes ----------------

    public class ZcadLinetypes : ZcadSymbolCollection<ZcadLinetype>
    {
        internal ZcadLinetypes(ZcadDocument owner) : base(owner) { }
        internal override SymbolTable Table { get { return (SymbolTable)owner.Db.Get(owner.Db.LinetypeTableId); } }

        public ZcadLinetype Add(string Name)
        {
            return V.Call(() =>
            {
                var existing = Table.Find(Name);
                if (existing != null) return ComFactory.Wrap<ZcadLinetype>(existing);
                var r = new LinetypeTableRecord { Name = Name };
                Table.Add(r);
                return ComFactory.Wrap<ZcadLinetype>(r);
            });
        }

        /// <summary>Loads a linetype from a linetype definition file (*NAME,description / A,dash,... lines) found on
        /// the support path; an error when the file or the name is not there or the linetype is already loaded.</summary>
        public void Load(string Name, string FileName)
        {
            string path = SupportPath.Find(FileName, owner.Db);
            if (path == null) throw V.Err("file not found: " + FileName);
            if (Table.Find(Name) != null) throw V.Err("the linetype " + Name + " is already loaded");
            var lines = File.ReadAllLines(path);
            for (int i = 0; i < lines.Length; i++)
            {
                string l = lines[i].Trim();
                if (!l.StartsWith("*")) continue;
                int c = l.IndexOf(',');
                string n = (c < 0 ? l.Substring(1) : l.Substring(1, c - 1)).Trim();
                if (!string.Equals(n, Name, StringComparison.OrdinalIgnoreCase)) continue;
                var r = new LinetypeTableRecord { Name = n, AsciiDescription = c < 0 ? "" : l.Substring(c + 1) };
                if (i + 1 < lines.Length && lines[i + 1].Trim().StartsWith("A", StringComparison.OrdinalIgnoreCase))
                {
                    foreach (var part in lines[i + 1].Trim().Substring(1).Split(',').Skip(1))
                    {
                        double d;
                        if (double.TryParse(part.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, out d)) r.dashes.Add(d);
                    }
                }
                V.Call(() => Table.Add(r));
                return;
            }
            throw V.Err("linetype " + Name + " not found in " + FileName);
        }
    }

    public class ZcadLinetype : ZcadObject
    {
        internal LinetypeTableRecord R { get { return (LinetypeTableRecord)obj; } }
        public string Name { get { return R.Name; } set { V.Call(() => { R.Name = value; }); } }
        public string Description { get { return R.description; } set { R.description = value ?? ""; } }
    }

    // ---------------- text styles ----------------

    public class ZcadTextStyles : ZcadSymbolCollection<ZcadTextStyle>
    {
        internal ZcadTextStyles(ZcadDocument owner) : base(owner) { }
        internal override SymbolTable Table { get { return (SymbolTable)owner.Db.Get(owner.Db.TextStyleTableId); } }
        public ZcadTextStyle Add(string Name)
        {
            return V.Call(() =>
            {
                var existing = Table.Find(Name);
                if (existing != null) return ComFactory.Wrap<ZcadTextStyle>(existing);
                var r = new TextStyleTableRecord { Name = Name };
                Table.Add(r);
                return ComFactory.Wrap<ZcadTextStyle>(r);
            });
        }
    }

    public class ZcadTextStyle : ZcadObject
    {
        internal TextStyleTableRecord R { get { return (TextStyleTableRecord)obj; } }
        public string Name { get { return R.Name; } set { V.Call(() => { R.Name = value; }); } }
        public double Height { get { return R.textSize; } set { R.textSize = value; Touch(); } }
        public double Width { get { return R.xscale; } set { R.xscale = value; Touch(); } }
        public string fontFile { get { return R.fileName; } set { R.fileName = value ?? ""; Touch(); } }
        public double ObliqueAngle { get { return R.oblique; } set { R.oblique = value; Touch(); } }
    }

    // ---------------- dimension styles ----------------

    public class ZcadDimStyles : ZcadSymbolCollection<ZcadDimStyle>
    {
        internal ZcadDimStyles(ZcadDocument owner) : base(owner) { }
        internal override SymbolTable Table { get { return (SymbolTable)owner.Db.Get(owner.Db.DimStyleTableId); } }

        /// <summary>A new dimension style with the drawing's current dimension settings; an existing one is returned.</summary>
        public ZcadDimStyle Add(string Name)
        {
            return V.Call(() =>
            {
                var existing = Table.Find(Name);
                if (existing != null) return ComFactory.Wrap<ZcadDimStyle>(existing);
                var r = new DimStyleTableRecord { Name = Name };
                r.CopyFrom(owner.Db.sysvars);
                Table.Add(r);
                return ComFactory.Wrap<ZcadDimStyle>(r);
            });
        }
    }

    public class ZcadDimStyle : ZcadObject
    {
        internal DimStyleTableRecord R { get { return (DimStyleTableRecord)obj; } }
        public string Name { get { return R.Name; } set { V.Call(() => { R.Name = value; }); } }

        /// <summary>Takes the dimension settings of another style, of a dimension (its style and overrides) or of a
        /// document (its current DIM* values).</summary>
        public void CopyFrom(object StyleSource)
        {
            var ds = StyleSource as ZcadDimStyle;
            if (ds != null) { foreach (var kv in ds.R.vars) R.vars[kv.Key] = kv.Value; Touch(); return; }
            var doc = StyleSource as ZcadDocument;
            if (doc != null) { R.CopyFrom(doc.Db.sysvars); Touch(); return; }
            var dim = StyleSource as ZcadDimension;
            if (dim != null)
            {
                var d = (Dimension)dim.obj;
                var st = d.db.GetByHandle(d.dimStyle) as DimStyleTableRecord;
                if (st != null) foreach (var kv in st.vars) R.vars[kv.Key] = kv.Value;
                Touch();
                return;
            }
            throw V.Err("CopyFrom needs a dimension style, a dimension or a document");
        }
    }

    // ---------------- layouts and page setups ----------------

    public class ZcadLayouts : ZcadTableCollection<ZcadLayout>
    {
        internal ZcadLayouts(ZcadDocument owner) : base(owner) { }
        /// <summary>In the order of the host's layout dictionary (sorted by name), not the tab order.</summary>
        internal override IList<DBObject> Items() { return DrawingModel.Layouts(owner.Db).OrderBy(l => l.LayoutName, StringComparer.OrdinalIgnoreCase).Cast<DBObject>().ToList(); }
        internal override DBObject Find(string name) { return DrawingModel.FindLayout(owner.Db, name); }
        public ZcadLayout Add(string Name) { return V.Call(() => ComFactory.Wrap<ZcadLayout>(DrawingModel.CreateLayout(owner.Db, Name))); }
    }

    public class ZcadPlotConfigurations : ZcadTableCollection<ZcadPlotConfiguration>
    {
        internal ZcadPlotConfigurations(ZcadDocument owner) : base(owner) { }
        internal DBDictionary Dict
        {
            get
            {
                var nod = (DBDictionary)owner.Db.Get(owner.Db.NamedObjectsDictionaryId);
                if (!nod.Contains("ACAD_PLOTSETTINGS")) nod.SetAt("ACAD_PLOTSETTINGS", new DBDictionary());
                return (DBDictionary)owner.Db.Get(nod.GetAt("ACAD_PLOTSETTINGS"));
            }
        }
        internal override IList<DBObject> Items() { return Dict.Values().OfType<PlotSettings>().Cast<DBObject>().ToList(); }
        internal override DBObject Find(string name) { var d = Dict; return d.Contains(name) ? owner.Db.Get(d.GetAt(name)) : null; }
        public ZcadPlotConfiguration Add(string Name, object ModelType = null)
        {
            return V.Call(() =>
            {
                var d = Dict;
                if (d.Contains(Name)) return ComFactory.Wrap<ZcadPlotConfiguration>(owner.Db.Get(d.GetAt(Name)));
                var p = new PlotSettings(!V.Missing(ModelType) && Convert.ToBoolean(ModelType));
                d.SetAt(Name, p);
                return ComFactory.Wrap<ZcadPlotConfiguration>(p);
            });
        }
    }

    public class ZcadPlotConfiguration : ZcadObject
    {
        internal PlotSettings P { get { return (PlotSettings)obj; } }
        public virtual string Name { get { return P.name; } set { P.name = value ?? ""; Touch(); } }
        public bool ModelType { get { return P.modelType; } }

        /// <summary>Takes the plot settings (paper, units, centring, origin, device, style sheet) of another one.</summary>
        public void CopyFrom(ZcadPlotConfiguration pPlotConfig) { V.Call(() => P.CopyFrom(pPlotConfig.P)); Touch(); }
        /// <summary>Paper width and height in millimetres.</summary>
        public void GetPaperSize(out double Width, out double Height) { Width = P.paperWidth; Height = P.paperHeight; }
        public ZcPlotPaperUnits PaperUnits { get { return (ZcPlotPaperUnits)(int)P.units; } set { P.units = (PlotPaperUnit)(int)value; Touch(); } }
        public bool CenterPlot { get { return P.centered; } set { P.centered = value; Touch(); } }
        public object PlotOrigin { get { return V.Arr2(P.plotOrigin); } set { var p = V.Doubles(value); P.plotOrigin = new Point2d(p[0], p[1]); Touch(); } }
        public string CanonicalMediaName { get { return P.media; } set { P.media = value ?? ""; Touch(); } }
        public string ConfigName { get { return P.device; } set { P.device = value ?? ""; Touch(); } }
        public string StyleSheet { get { return P.styleSheet; } set { P.styleSheet = value ?? ""; Touch(); } }
        public int PlotRotation { get { return (int)P.rotation; } set { P.rotation = (ZwSoft.ZwCAD.DatabaseServices.PlotRotation)value; Touch(); } }
        /// <summary>
        /// Empty in this stub; in the real host, this reloads the paper and device details of the
        /// configured plotter.
        /// </summary>
        public void RefreshPlotDeviceInfo() { }
    }

    public class ZcadLayout : ZcadPlotConfiguration
    {
        internal Layout Lay { get { return (Layout)obj; } }
        /// <summary>The layout's block (model space or its paper space).</summary>
        public ZcadBlock Block { get { return ComFactory.Wrap<ZcadBlock>(Lay.db.GetByHandle(Lay.block)); } }
        public override string Name { get { return Lay.name; } set { V.Call(() => LayoutManager.For(Lay.db).RenameLayout(Lay.name, value)); } }
        public int TabOrder { get { return Lay.tabOrder; } set { Lay.tabOrder = value; Touch(); } }
        public override void Delete() { V.Call(() => LayoutManager.For(Lay.db).DeleteLayout(Lay.name)); }
    }

    // ---------------- groups ----------------

    public class ZcadGroups : ZcadTableCollection<ZcadGroup>
    {
        internal ZcadGroups(ZcadDocument owner) : base(owner) { }
        internal DBDictionary Dict { get { return (DBDictionary)owner.Db.Get(owner.Db.GroupDictionaryId); } }
        internal override IList<DBObject> Items() { return Dict.Values().OfType<Group>().Cast<DBObject>().ToList(); }
        internal override DBObject Find(string name) { var d = Dict; return d.Contains(name) ? owner.Db.Get(d.GetAt(name)) : null; }

        /// <summary>A new empty group; an error when the name is taken or not a valid name.</summary>
        public ZcadGroup Add(string Name)
        {
            return V.Call(() =>
            {
                SymbolUtilityServices.ValidateSymbolName(Name, false);
                var d = Dict;
                if (d.Contains(Name)) throw V.Err("duplicate group name " + Name);
                var g = new Group("", true);
                d.SetAt(Name, g);
                return ComFactory.Wrap<ZcadGroup>(g);
            });
        }
    }

    public class ZcadGroup : ZcadObject, IEnumerable
    {
        internal Group G { get { return (Group)obj; } }
        public string Name { get { return G.name; } set { V.Call(() => { G.Name = value; }); } }
        public int Count { get { return G.Live().Count(); } }
        public ZcadEntity this[object Index]
        {
            get
            {
                var list = G.Live().ToList();
                int i;
                if (V.IsIndex(Index, out i)) { if (i < 0 || i >= list.Count) throw V.Err("index out of range"); return ComFactory.Wrap<ZcadEntity>(list[i]); }
                throw V.Err("a group item needs an index");
            }
        }
        public void AppendItems(object Objects) { foreach (var o in V.Objects(Objects)) G.Append(o.Id); Touch(); }
        public void RemoveItems(object Objects) { foreach (var o in V.Objects(Objects)) G.Remove(o.Id); Touch(); }
        /// <summary>
        /// Empty here; in the real host, Update regenerates the group's objects on screen.
        /// </summary>
        public void Update() { }
        public void Highlight(bool HighlightFlag) { foreach (var e in G.Live()) e.highlighted = HighlightFlag; }
        public string Layer { set { foreach (var e in G.Live()) e.Layer = value; } }
        public bool Visible { set { foreach (var e in G.Live()) e.visible = value; } }
        public override void Delete()
        {
            var d = (DBDictionary)G.db.Get(G.ownerId);
            if (d != null) d.Remove(G.Id);
            base.Delete();
        }
        public IEnumerator GetEnumerator() { return G.Live().Select(ComFactory.Wrap).ToList().GetEnumerator(); }
    }

    // ---------------- selection sets ----------------

    public class ZcadSelectionSets : IEnumerable
    {
        private readonly ZcadDocument owner;
        internal readonly List<ZcadSelectionSet> sets = new List<ZcadSelectionSet>();
        internal ZcadSelectionSets(ZcadDocument owner) { this.owner = owner; }
        public int Count { get { return sets.Count; } }
        public ZcadApplication Application { get { return ZcadApplication.Instance; } }

        /// <summary>A new named selection set; an error when the name exists.</summary>
        public ZcadSelectionSet Add(string Name)
        {
            if (sets.Any(s => string.Equals(s.Name, Name, StringComparison.OrdinalIgnoreCase))) throw V.Err("duplicate selection set name " + Name);
            var ss = new ZcadSelectionSet(owner, Name);
            sets.Add(ss);
            return ss;
        }
        public ZcadSelectionSet this[object Index]
        {
            get
            {
                int i;
                if (V.IsIndex(Index, out i)) { if (i < 0 || i >= sets.Count) throw V.Err("index out of range"); return sets[i]; }
                var s = sets.FirstOrDefault(x => string.Equals(x.Name, Convert.ToString(Index), StringComparison.OrdinalIgnoreCase));
                if (s == null) throw V.Err("no selection set " + Index);
                return s;
            }
        }
        public IEnumerator GetEnumerator() { return sets.ToList().GetEnumerator(); }
    }

    /// <summary>A named selection set; Select/SelectOnScreen/SelectAtPoint/SelectByPolygon fill it from the drawing or
    /// from the command-line input.</summary>
    public class ZcadSelectionSet : IZcadSelectionSet
    {
        private readonly ZcadDocument owner;
        private readonly string name;
        private readonly List<Entity> items = new List<Entity>();
        internal ZcadSelectionSet(ZcadDocument owner, string name) { this.owner = owner; this.name = name; }

        internal void Add(Entity e) { if (!items.Contains(e)) items.Add(e); }
        private List<Entity> Live() { items.RemoveAll(e => e.erased || e.db == null); return items; }

        public string Name { get { return name; } }
        public int Count { get { return Live().Count; } }
        public ZcadApplication Application { get { return ZcadApplication.Instance; } }
        public ZcadEntity this[object Index]
        {
            get
            {
                var list = Live();
                int i;
                if (!V.IsIndex(Index, out i) || i < 0 || i >= list.Count) throw V.Err("index out of range: " + Index);
                return ComFactory.Wrap<ZcadEntity>(list[i]);
            }
        }
        ZcadEntity IZcadSelectionSet.Item(object Index) { return this[Index]; }
        public IEnumerator GetEnumerator() { return Live().Select(ComFactory.Wrap).ToList().GetEnumerator(); }

        /// <summary>
        /// Only sets a flag on each entity, and nothing is drawn; in the real host, highlighting
        /// shows on screen.
        /// </summary>
        public void Highlight(bool bFlag) { foreach (var e in Live()) e.highlighted = bFlag; }
        public void Clear() { items.Clear(); }
        public void Delete() { items.Clear(); owner.SelectionSets.sets.Remove(this); }
        public void Erase() { foreach (var e in Live().ToList()) e.Erase(); items.Clear(); }
        public void AddItems(object pSelSet) { foreach (var o in V.Objects(pSelSet)) { var e = o as Entity; if (e != null) Add(e); } }
        public void RemoveItems(object Objects) { foreach (var o in V.Objects(Objects)) items.Remove(o as Entity); }
        /// <summary>
        /// Empty in this stub; in the real host, Update refreshes the selected objects on screen.
        /// </summary>
        public void Update() { }

        private void AddAll(IEnumerable<ObjectId> ids, object FilterType, object FilterData)
        {
            foreach (var id in Selection.FilterCom(owner.Db, ids, FilterType, FilterData)) Add((Entity)owner.Db.Get(id));
        }

        /// <summary>All (every space), Window/Crossing (two corners, current space), Last, Previous; optional DXF filter.</summary>
        public void Select(ZcSelect Mode, object Point1 = null, object Point2 = null, object FilterType = null, object FilterData = null)
        {
            var db = owner.Db;
            var ed = owner.doc.Editor;
            switch (Mode)
            {
                case ZcSelect.zcSelectionSetAll: AddAll(Selection.AllEntities(db), FilterType, FilterData); break;
                case ZcSelect.zcSelectionSetWindow:
                case ZcSelect.zcSelectionSetCrossing:
                    AddAll(Selection.Window(db, V.Pt(Point1), V.Pt(Point2), Mode == ZcSelect.zcSelectionSetCrossing), FilterType, FilterData); break;
                case ZcSelect.zcSelectionSetLast: { var l = Selection.Last(db); if (!l.IsNull) AddAll(new[] { l }, FilterType, FilterData); break; }
                case ZcSelect.zcSelectionSetPrevious: AddAll(owner.doc.previousSelection, FilterType, FilterData); break;
                default: throw V.Err("selection mode " + Mode + " needs SelectByPolygon");
            }
            owner.doc.previousSelection = Live().Select(e => e.Id).ToList();
        }

        public void SelectAtPoint(object Point, object FilterType = null, object FilterData = null)
        {
            var id = Selection.AtPoint(owner.Db, V.Pt(Point));
            if (!id.IsNull) AddAll(Selection.WithGroups(owner.Db, id), FilterType, FilterData);
        }

        public void SelectByPolygon(ZcSelect Mode, object PointsList, object FilterType = null, object FilterData = null)
        {
            var d = V.Doubles(PointsList);
            var pts = new List<Point3d>();
            for (int i = 0; i + 2 < d.Length + 1 && i + 1 < d.Length; i += 3) pts.Add(new Point3d(d[i], d[i + 1], i + 2 < d.Length ? d[i + 2] : 0));
            int mode = Mode == ZcSelect.zcSelectionSetFence ? 2 : Mode == ZcSelect.zcSelectionSetWindowPolygon ? 6 : 7;
            AddAll(Selection.Polygon(owner.Db, pts, mode), FilterType, FilterData);
        }

        /// <summary>Reads a selection from the command-line input (handles, x,y picks, ALL, L, P, W/C p1 p2).</summary>
        public void SelectOnScreen(object FilterType = null, object FilterData = null)
        {
            CommandLine.Prompt("\nSelect objects: ");
            var ids = CommandLine.ReadSelection(owner.doc, false);
            if (ids == null) throw V.Err("selection cancelled");
            AddAll(ids, FilterType, FilterData);
            owner.doc.previousSelection = Live().Select(e => e.Id).ToList();
        }
    }
}
