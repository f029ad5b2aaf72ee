// Stand-in for the ZWCAD host API: ZwSoft.ZwCAD.DatabaseServices dictionaries and the objects kept in them
// (layouts and page setups, groups, multileader styles) and the layout manager.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using ZwSoft.ZwCAD.Geometry;
using ZwSoft.ZwCAD.Runtime;
using ZwcadStandin;

namespace ZwSoft.ZwCAD.DatabaseServices
{
    public struct DBDictionaryEntry
    {
        public DBDictionaryEntry(string key, ObjectId value) { Key = key; Value = value; }
        public string Key { get; private set; }
        public ObjectId Value { get; private set; }
        public ObjectId m_value { get { return Value; } }
    }

    public class DBDictionary : DBObject, IEnumerable, IContainer
    {
        internal List<KeyValuePair<string, long>> entries = new List<KeyValuePair<string, long>>();

        public DBDictionary() { }

        internal int IndexOf(string key) { return entries.FindIndex(e => string.Equals(e.Key, key, StringComparison.OrdinalIgnoreCase) && Live(e.Value)); }
        private bool Live(long h) { var o = db == null ? null : db.GetByHandle(h); return o != null && !o.erased; }

        public int Count { get { return entries.Count(e => Live(e.Value)); } }
        public bool Contains(string entryName) { return IndexOf(entryName) >= 0; }
        public bool Contains(ObjectId id) { return entries.Any(e => e.Value == id.h && Live(e.Value)); }

        public ObjectId GetAt(string entryName)
        {
            int i = IndexOf(entryName);
            if (i < 0) throw new Runtime.Exception(ErrorStatus.KeyNotFound, entryName);
            return db.Id(entries[i].Value);
        }

        [IndexerName("Item")]
        public ObjectId this[string key] { get { return GetAt(key); } }

        /// <summary>Adds (or replaces) the entry; a new object becomes database-resident and owned by this dictionary.</summary>
        public ObjectId SetAt(string searchKey, DBObject newValue)
        {
            if (db == null) throw new Runtime.Exception(ErrorStatus.NotInDatabase);
            if (newValue == null) throw new Runtime.Exception(ErrorStatus.InvalidInput);
            UpgradeOpen();
            if (newValue.db == null) db.AddObject(newValue, Id);
            else newValue.ownerId = Id;
            int i = IndexOf(searchKey);
            if (i >= 0) entries[i] = new KeyValuePair<string, long>(searchKey, newValue.handle);
            else entries.Add(new KeyValuePair<string, long>(searchKey, newValue.handle));
            var named = newValue as INamedEntry;
            if (named != null) named.EntryName = searchKey;
            return newValue.Id;
        }

        public ObjectId Remove(string key)
        {
            int i = IndexOf(key);
            if (i < 0) throw new Runtime.Exception(ErrorStatus.KeyNotFound, key);
            UpgradeOpen();
            long h = entries[i].Value;
            entries.RemoveAt(i);
            return db.Id(h);
        }
        public void Remove(ObjectId id) { UpgradeOpen(); entries.RemoveAll(e => e.Value == id.h); }

        public string NameAt(ObjectId id) { foreach (var e in entries) if (e.Value == id.h) return e.Key; throw new Runtime.Exception(ErrorStatus.KeyNotFound); }
        public void SetName(string oldName, string newName)
        {
            int i = IndexOf(oldName);
            if (i < 0) throw new Runtime.Exception(ErrorStatus.KeyNotFound, oldName);
            if (IndexOf(newName) >= 0 && !string.Equals(oldName, newName, StringComparison.OrdinalIgnoreCase)) throw new Runtime.Exception(ErrorStatus.DuplicateKey, newName);
            UpgradeOpen();
            entries[i] = new KeyValuePair<string, long>(newName, entries[i].Value);
            var named = db.GetByHandle(entries[i].Value) as INamedEntry;
            if (named != null) named.EntryName = newName;
        }

        public IEnumerator GetEnumerator()
        {
            return entries.Where(e => Live(e.Value)).Select(e => new DBDictionaryEntry(e.Key, db.Id(e.Value))).ToList().GetEnumerator();
        }

        internal IEnumerable<DBObject> Values() { return entries.Where(e => Live(e.Value)).Select(e => db.GetByHandle(e.Value)).ToList(); }

        void IContainer.AddChild(DBObject child, string key) { entries.Add(new KeyValuePair<string, long>(key, child.handle)); }
        void IContainer.RemoveChild(ObjectId id) { entries.RemoveAll(e => e.Value == id.h); }
    }

    /// <summary>Objects whose name is their dictionary key (groups, layouts, page setups, multileader styles).</summary>
    internal interface INamedEntry { string EntryName { get; set; } }

    // ---------------- page setups and layouts ----------------

    public enum PlotPaperUnit { Inches = 0, Millimeters = 1, Pixels = 2 }
    public enum PlotRotation { Degrees000 = 0, Degrees090 = 1, Degrees180 = 2, Degrees270 = 3 }

    public class PlotSettings : DBObject, INamedEntry
    {
        internal string name = "";
        internal double paperWidth = 420, paperHeight = 297;
        internal PlotPaperUnit units = PlotPaperUnit.Millimeters;
        internal bool centered;
        internal Point2d plotOrigin;
        internal string media = "ISO_A3_(420.00_x_297.00_MM)", device = "None", styleSheet = "";
        internal PlotRotation rotation;
        internal bool modelType;

        public PlotSettings(bool modelType) { this.modelType = modelType; }
        internal PlotSettings() { }

        public string PlotSettingsName { get { return name; } set { name = value ?? ""; } }
        string INamedEntry.EntryName { get { return name; } set { name = value; } }
        public bool ModelType { get { return modelType; } }
        /// <summary>Paper width and height in millimetres.</summary>
        public Point2d PlotPaperSize { get { return new Point2d(paperWidth, paperHeight); } }
        public PlotPaperUnit PlotPaperUnits { get { return units; } }
        public bool PlotCentered { get { return centered; } }
        public Point2d PlotOrigin { get { return plotOrigin; } }
        public string CanonicalMediaName { get { return media; } }
        public string PlotConfigurationName { get { return device; } }
        public string CurrentStyleSheet { get { return styleSheet; } }
        public PlotRotation PlotRotation { get { return rotation; } }

        public void CopyFrom(DBObject other)
        {
            var p = other as PlotSettings;
            if (p == null) throw new Runtime.Exception(ErrorStatus.InvalidInput, "not a page setup");
            paperWidth = p.paperWidth; paperHeight = p.paperHeight; units = p.units; centered = p.centered; plotOrigin = p.plotOrigin;
            media = p.media; device = p.device; styleSheet = p.styleSheet; rotation = p.rotation;
        }

        internal override void SaveFields(RecordWriter w)
        {
            w.Str("name", name); w.D("paperwidth", paperWidth); w.D("paperheight", paperHeight); w.Int("units", (int)units); w.Bool("centered", centered);
            w.Pt2("origin", plotOrigin); w.Str("media", media); w.Str("device", device); w.Str("stylesheet", styleSheet); w.Int("rotation", (int)rotation); w.Bool("model", modelType);
        }
        internal override void LoadFields(RecordReader r)
        {
            name = r.Str("name", ""); paperWidth = r.D("paperwidth", 420); paperHeight = r.D("paperheight", 297); units = (PlotPaperUnit)r.Int("units", 1);
            centered = r.Bool("centered"); plotOrigin = r.Pt2("origin"); media = r.Str("media", ""); device = r.Str("device", "None"); styleSheet = r.Str("stylesheet", "");
            rotation = (PlotRotation)r.Int("rotation", 0); modelType = r.Bool("model");
        }
    }

    public sealed class Layout : PlotSettings
    {
        internal int tabOrder;
        internal long block;
        internal int lastCvport = 1;

        public Layout() { }

        public string LayoutName { get { return name; } set { if (db != null) LayoutManager.For(db).RenameLayout(name, value); else name = value; } }
        public int TabOrder { get { return tabOrder; } set { tabOrder = value; } }
        public ObjectId BlockTableRecordId { get { return db == null ? ObjectId.Null : db.Id(block); } }
        public bool TabSelected { get { return db != null && string.Equals(LayoutManager.For(db).CurrentLayout, name, StringComparison.OrdinalIgnoreCase); } }

        /// <summary>Viewports of the layout: the paper space viewport is not an object in the stand-in, so the list
        /// starts with the layout's first floating viewport.</summary>
        public ObjectIdCollection GetViewports()
        {
            var c = new ObjectIdCollection();
            var btr = db == null ? null : db.GetByHandle(block) as BlockTableRecord;
            if (btr != null) foreach (var v in btr.Entities().OfType<Viewport>()) c.Add(v.Id);
            return c;
        }
        /// <summary>
        /// Empty in this stub, so the layout is left as it is; in AutoCAD and ZWCAD, Initialize
        /// sets up the new layout, including its default viewport.
        /// </summary>
        public void Initialize() { }

        internal override void SaveFields(RecordWriter w) { base.SaveFields(w); w.Int("taborder", tabOrder); w.Ref("block", block); }
        internal override void LoadFields(RecordReader r) { base.LoadFields(r); tabOrder = r.Int("taborder", 0); block = r.Ref("block"); }
    }

    public class LayoutEventArgs : EventArgs
    {
        public LayoutEventArgs(string name, ObjectId id) { Name = name; Id = id; }
        public string Name { get; private set; }
        public ObjectId Id { get; private set; }
    }
    public delegate void LayoutEventHandler(object sender, LayoutEventArgs e);

    /// <summary>Layouts of the active drawing: current layout (CTAB), create, delete, rename, copy.</summary>
    public sealed class LayoutManager
    {
        private readonly Database db;
        private LayoutManager(Database db) { this.db = db; }
        private static readonly Dictionary<Database, LayoutManager> managers = new Dictionary<Database, LayoutManager>();

        internal static LayoutManager For(Database db)
        {
            lock (managers)
            {
                LayoutManager m;
                if (!managers.TryGetValue(db, out m)) { m = new LayoutManager(db); managers[db] = m; }
                return m;
            }
        }

        /// <summary>The layout manager of the active document's drawing.</summary>
        public static LayoutManager Current
        {
            get
            {
                var d = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
                if (d == null) throw new Runtime.Exception(ErrorStatus.NoDocument);
                return For(d.Database);
            }
        }

        public event LayoutEventHandler LayoutSwitched;
        public event LayoutEventHandler LayoutCreated;
        public event LayoutEventHandler LayoutRemoved;

        public string CurrentLayout
        {
            get { return Convert.ToString(db.sysvars.Get("CTAB")); }
            set { DrawingModel.SwitchLayout(db, value); }
        }

        internal void RaiseSwitched(Layout l) { var h = LayoutSwitched; if (h != null) h(this, new LayoutEventArgs(l.name, l.Id)); }

        public int LayoutCount { get { return DrawingModel.Layouts(db).Count(); } }
        public bool LayoutExists(string name) { return DrawingModel.FindLayout(db, name) != null; }

        public ObjectId GetLayoutId(string name)
        {
            var l = DrawingModel.FindLayout(db, name);
            return l == null ? ObjectId.Null : l.Id;
        }

        public ObjectId CreateLayout(string newLayoutName)
        {
            var l = DrawingModel.CreateLayout(db, newLayoutName);
            var h = LayoutCreated; if (h != null) h(this, new LayoutEventArgs(l.name, l.Id));
            return l.Id;
        }

        public void DeleteLayout(string delLayoutName)
        {
            var l = DrawingModel.FindLayout(db, delLayoutName);
            if (l == null) throw new Runtime.Exception(ErrorStatus.KeyNotFound, delLayoutName);
            DrawingModel.DeleteLayout(db, l);
            var h = LayoutRemoved; if (h != null) h(this, new LayoutEventArgs(delLayoutName, l.Id));
        }

        public void RenameLayout(string oldName, string newName)
        {
            var l = DrawingModel.FindLayout(db, oldName);
            if (l == null) throw new Runtime.Exception(ErrorStatus.KeyNotFound, oldName);
            if (l.modelType) throw new Runtime.Exception(ErrorStatus.NotApplicable, "the Model layout cannot be renamed");
            if (string.Equals(oldName, newName, StringComparison.Ordinal)) return;
            var other = DrawingModel.FindLayout(db, newName);
            if (other != null && !ReferenceEquals(other, l)) throw new Runtime.Exception(ErrorStatus.DuplicateKey, newName);
            bool current = string.Equals(CurrentLayout, oldName, StringComparison.OrdinalIgnoreCase);
            ((DBDictionary)db.Get(db.LayoutDictionaryId)).SetName(oldName, newName);
            if (current) db.sysvars.SetRaw("CTAB", newName);
        }

        public void CopyLayout(string copyName, string newName)
        {
            var src = DrawingModel.FindLayout(db, copyName);
            if (src == null) throw new Runtime.Exception(ErrorStatus.KeyNotFound, copyName);
            var l = DrawingModel.CreateLayout(db, newName);
            l.CopyFrom(src);
            var srcBlock = (BlockTableRecord)db.GetByHandle(src.block);
            var dstBlock = (BlockTableRecord)db.GetByHandle(l.block);
            foreach (var e in srcBlock.Entities().ToList())
            {
                var c = (Entity)e.Clone();
                if (c is Viewport) ((Viewport)c).number = 0;
                dstBlock.AppendEntity(c);
            }
        }
    }

    // ---------------- groups ----------------

    public sealed class Group : DBObject, INamedEntry
    {
        internal string name = "";
        internal string description = "";
        internal bool selectable = true;
        internal List<long> items = new List<long>();

        public Group() { }
        public Group(string grpDesc, bool selectable) { description = grpDesc ?? ""; this.selectable = selectable; }

        public string Name { get { return name; } set { if (db != null) ((DBDictionary)db.Get(ownerId)).SetName(name, value); else name = value; } }
        string INamedEntry.EntryName { get { return name; } set { name = value; } }
        public string Description { get { return description; } set { description = value ?? ""; } }
        public bool Selectable { get { return selectable; } set { selectable = value; } }
        public bool IsAnonymous { get { return name.StartsWith("*"); } }
        public int NumEntities { get { return Live().Count(); } }

        internal IEnumerable<Entity> Live()
        {
            if (db == null) yield break;
            foreach (long h in items.ToArray()) { var e = db.GetByHandle(h) as Entity; if (e != null && !e.erased) yield return e; }
        }

        public void Append(ObjectId id) { if (!items.Contains(id.h)) items.Add(id.h); }
        public void Append(ObjectIdCollection ids) { foreach (ObjectId id in ids) Append(id); }
        public void InsertAt(int index, ObjectId id) { if (!items.Contains(id.h)) items.Insert(Math.Min(index, items.Count), id.h); }
        public void InsertAt(int index, ObjectIdCollection ids)
        {
            int i = index;
            foreach (ObjectId id in ids) if (!items.Contains(id.h)) items.Insert(Math.Min(i++, items.Count), id.h);
        }
        public void Remove(ObjectId id) { items.Remove(id.h); }
        public void Clear() { items.Clear(); }
        public bool Has(Entity entity) { return entity != null && items.Contains(entity.handle); }
        public ObjectId[] GetAllEntityIds() { return Live().Select(e => e.Id).ToArray(); }

        internal override void SaveFields(RecordWriter w)
        {
            w.Str("name", name); w.Str("description", description); w.Bool("selectable", selectable);
            w.Str("items", string.Join(",", items.Select(h => h.ToString("X"))));
        }
        internal override void LoadFields(RecordReader r)
        {
            name = r.Str("name", ""); description = r.Str("description", ""); selectable = r.Bool("selectable", true);
            items = r.Str("items", "").Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries).Select(x => r.MapHandle(Convert.ToInt64(x, 16))).ToList();
        }
    }

    // ---------------- multileader styles ----------------

    public sealed class MLeaderStyle : DBObject, INamedEntry
    {
        internal string name = "";
        internal double arrowSize = 4, textHeight = 4, scale = 1, landingGap = 2, doglegLength = 8;
        internal long textStyle;
        internal string description = "";

        public MLeaderStyle() { }

        public string Name { get { return name; } set { name = value ?? ""; } }
        string INamedEntry.EntryName { get { return name; } set { name = value; } }
        public string Description { get { return description; } set { description = value ?? ""; } }
        public double ArrowSize { get { return arrowSize; } set { arrowSize = value; } }
        public double TextHeight { get { return textHeight; } set { textHeight = value; } }
        public double Scale { get { return scale; } set { scale = value; } }
        public double LandingGap { get { return landingGap; } set { landingGap = value; } }
        public double DoglegLength { get { return doglegLength; } set { doglegLength = value; } }
        public ObjectId TextStyleId { get { return db == null ? ObjectId.Null : db.Id(textStyle); } set { textStyle = value.h; } }
        /// <summary>
        /// Always false in this stub and the setter ignores its value, while the library's
        /// multileader style keeps the annotative setting it is given.
        /// </summary>
        public bool Annotative { get { return false; } set { } }

        /// <summary>Copies the style settings (not the name).</summary>
        public void CopyFrom(DBObject other)
        {
            var s = other as MLeaderStyle;
            if (s == null) throw new Runtime.Exception(ErrorStatus.InvalidInput, "not a multileader style");
            arrowSize = s.arrowSize; textHeight = s.textHeight; scale = s.scale; landingGap = s.landingGap; doglegLength = s.doglegLength;
            textStyle = s.db == db ? s.textStyle : textStyle; description = s.description;
        }

        internal override void SaveFields(RecordWriter w)
        {
            w.Str("name", name); w.D("arrowsize", arrowSize); w.D("textheight", textHeight); w.D("scale", scale); w.D("landinggap", landingGap); w.D("dogleg", doglegLength);
        }
        internal override void LoadFields(RecordReader r)
        {
            name = r.Str("name", ""); arrowSize = r.D("arrowsize", 4); textHeight = r.D("textheight", 4); scale = r.D("scale", 1); landingGap = r.D("landinggap", 2); doglegLength = r.D("dogleg", 8);
        }
    }

    public sealed class Xrecord : DBObject
    {
        public ResultBuffer Data { get; set; }
    }
}
