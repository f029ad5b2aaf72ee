// Stand-in for the ZWCAD host API: ZwSoft.ZwCAD.DatabaseServices symbol tables (blocks, layers, linetypes, text
// styles, dimension styles, UCSs, views, registered applications).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using ZwSoft.ZwCAD.Colors;
using ZwSoft.ZwCAD.Geometry;
using ZwSoft.ZwCAD.Runtime;
using ZwcadStandin;

namespace ZwSoft.ZwCAD.DatabaseServices
{
    /// <summary>An object that owns other objects by handle (tables, block definitions, dictionaries, inserts).</summary>
    internal interface IContainer
    {
        void AddChild(DBObject child, string key);
        void RemoveChild(ObjectId id);
    }

    public abstract class SymbolTable : DBObject, IEnumerable, IContainer
    {
        internal List<long> records = new List<long>();

        internal IEnumerable<SymbolTableRecord> Records()
        {
            foreach (long h in records.ToArray())
            {
                var r = db == null ? null : db.GetByHandle(h) as SymbolTableRecord;
                if (r != null && !r.erased) yield return r;
            }
        }

        internal SymbolTableRecord Find(string name)
        {
            if (name == null) return null;
            foreach (var r in Records()) if (string.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase)) return r;
            return null;
        }

        /// <summary>
        /// Has(string) skips erased records here through Find. The public SymbolTable.Has also
        /// reports a record that is erased but still in the table.
        /// </summary>
        public bool Has(string key) { return Find(key) != null; }
        public bool Has(ObjectId id) { return id.db == db && records.Contains(id.h) && !id.IsErased; }

        /// <summary>The id of the record with this name (case-insensitive); eKeyNotFound when there is none.</summary>
        [IndexerName("Item")]
        public ObjectId this[string key]
        {
            get
            {
                var r = Find(key);
                if (r == null) throw new Runtime.Exception(ErrorStatus.KeyNotFound, key);
                return r.Id;
            }
        }

        public ObjectId Add(SymbolTableRecord value)
        {
            if (value == null) throw new Runtime.Exception(ErrorStatus.InvalidInput);
            if (db == null) throw new Runtime.Exception(ErrorStatus.NotInDatabase);
            if (string.IsNullOrEmpty(value.name)) throw new Runtime.Exception(ErrorStatus.InvalidInput, "record without name");
            if (Find(value.name) != null) throw new Runtime.Exception(ErrorStatus.DuplicateRecordName, value.name);
            UpgradeOpen();
            db.AddObject(value, Id);
            records.Add(value.handle);
            return value.Id;
        }

        public IEnumerator GetEnumerator() { return Records().Select(r => r.Id).ToList().GetEnumerator(); }
        /// <summary>
        /// IncludingErased returns the same table, and Records() drops erased entries, so erased
        /// records never appear. The public property does enumerate erased records.
        /// </summary>
        public SymbolTable IncludingErased { get { return this; } }

        void IContainer.AddChild(DBObject child, string key) { records.Add(child.handle); }
        void IContainer.RemoveChild(ObjectId id) { records.Remove(id.h); }
    }

    public abstract class SymbolTableRecord : DBObject
    {
        internal string name = "";
        public string Name
        {
            get { return name; }
            set
            {
                if (value == name) return;
                if (db != null)
                {
                    var table = db.Get(ownerId) as SymbolTable;
                    if (table != null)
                    {
                        var other = table.Find(value);
                        if (other != null && !ReferenceEquals(other, this)) throw new Runtime.Exception(ErrorStatus.DuplicateRecordName, value);
                    }
                }
                if (!(this is BlockTableRecord && value.StartsWith("*"))) SymbolUtilityServices.ValidateSymbolName(value, true);
                name = value;
            }
        }
        public bool IsDependent { get { return name.Contains("|"); } }
        /// <summary>
        /// IsResolved is always true in this stub, whatever the record's external-reference state.
        /// </summary>
        public bool IsResolved { get { return true; } }
        internal override void SaveFields(RecordWriter w) { w.Str("name", name); }
        internal override void LoadFields(RecordReader r) { name = r.Str("name", ""); }
    }

    // ---------------- blocks ----------------

    public sealed class BlockTable : SymbolTable
    {
    }

    public sealed class BlockTableRecord : SymbolTableRecord, IContainer
    {
        public const string ModelSpace = "*Model_Space";
        public const string PaperSpace = "*Paper_Space";

        internal List<long> entities = new List<long>();
        internal Point3d origin;
        internal bool explodable = true;
        internal string comments = "";
        internal long layout;

        public BlockTableRecord() { }

        public Point3d Origin { get { return origin; } set { origin = value; } }
        public bool Explodable { get { return explodable; } set { explodable = value; } }
        public string Comments { get { return comments; } set { comments = value ?? ""; } }
        /// <summary>
        /// Annotative is always False here and the setter is ignored, while the public property
        /// stores the block's annotative state.
        /// </summary>
        public AnnotativeStates Annotative { get { return AnnotativeStates.False; } set { } }
        public bool IsLayout { get { return name.StartsWith(ModelSpace, StringComparison.OrdinalIgnoreCase) || name.StartsWith(PaperSpace, StringComparison.OrdinalIgnoreCase); } }
        public ObjectId LayoutId { get { return db == null ? ObjectId.Null : db.Id(layout); } set { layout = value.h; } }
        public bool IsAnonymous { get { return name.StartsWith("*") && !IsLayout; } }
        /// <summary>
        /// The external-reference, overlay and dynamic-block flags are always false here. PathName
        /// is always empty and Units always Millimeters, and the setters of both are ignored.
        /// </summary>
        public bool IsFromExternalReference { get { return false; } }
        public bool IsFromOverlayReference { get { return false; } }
        public bool IsDynamicBlock { get { return false; } }
        public string PathName { get { return ""; } set { } }
        public UnitsValue Units { get { return UnitsValue.Millimeters; } set { } }

        internal IEnumerable<Entity> Entities()
        {
            foreach (long h in entities.ToArray())
            {
                var e = db == null ? null : db.GetByHandle(h) as Entity;
                if (e != null && !e.erased) yield return e;
            }
        }

        public bool HasAttributeDefinitions { get { return Entities().OfType<AttributeDefinition>().Any(); } }

        /// <summary>Adds the entity to this block (model/paper space or a block definition).</summary>
        public ObjectId AppendEntity(Entity entity)
        {
            if (entity == null) throw new Runtime.Exception(ErrorStatus.InvalidInput);
            if (db == null) throw new Runtime.Exception(ErrorStatus.NotInDatabase);
            UpgradeOpen();
            db.AddObject(entity, Id, 0, false);
            entities.Add(entity.handle);
            entity.OnAppended(this);
            db.RaiseAppended(entity);
            return entity.Id;
        }

        /// <summary>Moves database-resident entities from their block into this one.</summary>
        public void AssumeOwnershipOf(ObjectIdCollection entitiesToMove)
        {
            UpgradeOpen();
            foreach (ObjectId id in entitiesToMove)
            {
                var e = db.Get(id) as Entity;
                if (e == null) throw new Runtime.Exception(ErrorStatus.InvalidInput, "not an entity");
                var owner = db.Get(e.ownerId) as BlockTableRecord;
                if (owner != null && !ReferenceEquals(owner, this))
                {
                    owner.UpgradeOpen();
                    owner.entities.Remove(e.handle);
                }
                if (!entities.Contains(e.handle)) entities.Add(e.handle);
                e.ownerId = Id;
            }
        }

        /// <summary>
        /// Both arguments are ignored. Only references whose block field is this record are
        /// collected, so references nested inside other block definitions are not followed.
        /// </summary>
        public ObjectIdCollection GetBlockReferenceIds(bool directOnly, bool forceValidity)
        {
            var c = new ObjectIdCollection();
            if (db == null) return c;
            foreach (var o in db.objects.Values.ToList())
            {
                var br = o as BlockReference;
                if (br != null && !br.erased && br.block == handle) c.Add(br.Id);
            }
            return c;
        }

        /// <summary>
        /// Always empty in this stub. The public method lists the anonymous blocks generated from a
        /// dynamic block.
        /// </summary>
        public ObjectIdCollection GetAnonymousBlockIds() { return new ObjectIdCollection(); }

        public IEnumerator GetEnumerator() { return Entities().Select(e => e.Id).ToList().GetEnumerator(); }
        /// <summary>
        /// This gives the same record, and Entities() drops erased entities, so erased entities
        /// never appear, unlike the public property.
        /// </summary>
        public BlockTableRecord IncludingErased { get { return this; } }

        void IContainer.AddChild(DBObject child, string key) { entities.Add(child.handle); }
        void IContainer.RemoveChild(ObjectId id) { entities.Remove(id.h); }

        internal override void SaveFields(RecordWriter w)
        {
            base.SaveFields(w);
            w.Pt("origin", origin); w.Bool("explodable", explodable); w.Str("comments", comments); w.Ref("layout", layout);
        }
        internal override void LoadFields(RecordReader r)
        {
            base.LoadFields(r);
            origin = r.Pt("origin"); explodable = r.Bool("explodable", true); comments = r.Str("comments", ""); layout = r.Ref("layout");
        }
    }

    public enum UnitsValue { Undefined = 0, Inches = 1, Feet = 2, Millimeters = 4, Centimeters = 5, Meters = 6 }

    // ---------------- layers ----------------

    public sealed class LayerTable : SymbolTable
    {
        /// <summary>
        /// Does nothing in this stub, and IsUsed is fixed at true. In the public API, IsUsed
        /// reflects the usage data that this call computes.
        /// </summary>
        public void GenerateUsageData() { }
    }

    public enum LineWeight { ByLineWeightDefault = -3, ByBlock = -2, ByLayer = -1, LineWeight000 = 0, LineWeight025 = 25, LineWeight050 = 50 }

    public sealed class LayerTableRecord : SymbolTableRecord
    {
        internal Color color = Color.FromColorIndex(ColorMethod.ByAci, 7);
        internal long linetype;
        internal bool isOff, isFrozen, isLocked, isPlottable = true, vpDefault, isHidden;
        internal string description = "";
        internal LineWeight lineWeight = LineWeight.ByLineWeightDefault;

        public LayerTableRecord() { }

        internal override void OnAddedToDatabase()
        {
            if (linetype == 0 || db.GetByHandle(linetype) == null)
            {
                var lt = db.Get(db.LinetypeTableId) as LinetypeTable;
                var c = lt == null ? null : lt.Find("Continuous");
                linetype = c == null ? 0 : c.handle;
            }
        }

        public Color Color { get { return color; } set { color = value ?? Color.FromColorIndex(ColorMethod.ByAci, 7); } }
        public ObjectId LinetypeObjectId
        {
            get { return db == null ? ObjectId.Null : (linetype != 0 ? db.Id(linetype) : ((LinetypeTable)db.Get(db.LinetypeTableId))["Continuous"]); }
            set { linetype = value.h; }
        }
        public bool IsOff { get { return isOff; } set { isOff = value; } }
        public bool IsFrozen
        {
            get { return isFrozen; }
            set
            {
                if (value && db != null && db.clayer == handle && handle != 0) throw new Runtime.Exception(ErrorStatus.InvalidLayer, "the current layer cannot be frozen");
                isFrozen = value;
            }
        }
        public bool IsLocked { get { return isLocked; } set { isLocked = value; } }
        public bool IsPlottable { get { return isPlottable; } set { isPlottable = value; } }
        public bool IsHidden { get { return isHidden; } set { isHidden = value; } }
        public bool IsUsed { get { return true; } }
        public string Description { get { return description; } set { description = value ?? ""; } }
        /// <summary>True: the layer is frozen in viewports created from now on.</summary>
        public bool ViewportVisibilityDefault { get { return vpDefault; } set { vpDefault = value; } }
        public LineWeight LineWeight { get { return lineWeight; } set { lineWeight = value; } }
        /// <summary>
        /// MaterialId is always ObjectId.Null here and the setter is ignored.
        /// </summary>
        public ObjectId MaterialId { get { return ObjectId.Null; } set { } }

        internal override void SaveFields(RecordWriter w)
        {
            base.SaveFields(w);
            w.Color("color", color); w.Ref("linetype", linetype); w.Bool("off", isOff); w.Bool("frozen", isFrozen); w.Bool("locked", isLocked);
            w.Bool("plot", isPlottable); w.Bool("vpdefault", vpDefault); w.Str("description", description); w.Int("lineweight", (int)lineWeight);
        }
        internal override void LoadFields(RecordReader r)
        {
            base.LoadFields(r);
            color = r.Color("color", 7); linetype = r.Ref("linetype"); isOff = r.Bool("off"); isFrozen = r.Bool("frozen"); isLocked = r.Bool("locked");
            isPlottable = r.Bool("plot", true); vpDefault = r.Bool("vpdefault"); description = r.Str("description", ""); lineWeight = (LineWeight)r.Int("lineweight", -3);
        }
    }

    // ---------------- linetypes ----------------

    public sealed class LinetypeTable : SymbolTable { }

    public sealed class LinetypeTableRecord : SymbolTableRecord
    {
        internal string description = "";
        internal List<double> dashes = new List<double>();
        public string AsciiDescription { get { return description; } set { description = value ?? ""; } }
        public string Comments { get { return description; } set { description = value ?? ""; } }
        public int NumDashes { get { return dashes.Count; } set { while (dashes.Count < value) dashes.Add(0); while (dashes.Count > value) dashes.RemoveAt(dashes.Count - 1); } }
        public double DashLengthAt(int index) { return dashes[index]; }
        public void SetDashLengthAt(int index, double value) { dashes[index] = value; }
        /// <summary>
        /// PatternLength is computed as the sum of absolute dash lengths, and its setter is
        /// ignored. The public property stores the value set.
        /// </summary>
        public double PatternLength { get { return dashes.Sum(d => Math.Abs(d)); } set { } }
        internal override void SaveFields(RecordWriter w)
        {
            base.SaveFields(w); w.Str("description", description);
            w.Str("dashes", string.Join(";", dashes.Select(d => d.ToString("R", System.Globalization.CultureInfo.InvariantCulture))));
        }
        internal override void LoadFields(RecordReader r)
        {
            base.LoadFields(r); description = r.Str("description", "");
            dashes = r.Str("dashes", "").Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries).Select(x => double.Parse(x, System.Globalization.CultureInfo.InvariantCulture)).ToList();
        }
    }

    // ---------------- text styles ----------------

    public sealed class TextStyleTable : SymbolTable { }

    public sealed class TextStyleTableRecord : SymbolTableRecord
    {
        internal double textSize, xscale = 1, oblique;
        internal string fileName = "txt";
        public double TextSize { get { return textSize; } set { textSize = value; } }
        public double XScale { get { return xscale; } set { xscale = value; } }
        public double ObliquingAngle { get { return oblique; } set { oblique = value; } }
        public string FileName { get { return fileName; } set { fileName = value ?? ""; } }
        internal override void SaveFields(RecordWriter w) { base.SaveFields(w); w.D("size", textSize); w.D("xscale", xscale); w.D("oblique", oblique); w.Str("font", fileName); }
        internal override void LoadFields(RecordReader r) { base.LoadFields(r); textSize = r.D("size"); xscale = r.D("xscale", 1); oblique = r.D("oblique"); fileName = r.Str("font", "txt"); }
    }

    // ---------------- dimension styles ----------------

    public sealed class DimStyleTable : SymbolTable { }

    public sealed class DimStyleTableRecord : SymbolTableRecord
    {
        /// <summary>The DIM* variables of the style.</summary>
        internal Dictionary<string, object> vars = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);

        public DimStyleTableRecord() { foreach (var kv in SysVarStore.DimVarDefaults) vars[kv.Key] = kv.Value; }

        internal object Var(string n) { object v; return vars.TryGetValue(n, out v) ? v : SysVarStore.DimVarDefaults[n]; }
        public double Dimscale { get { return Convert.ToDouble(Var("DIMSCALE")); } set { vars["DIMSCALE"] = value; } }
        public double Dimasz { get { return Convert.ToDouble(Var("DIMASZ")); } set { vars["DIMASZ"] = value; } }
        public double Dimtxt { get { return Convert.ToDouble(Var("DIMTXT")); } set { vars["DIMTXT"] = value; } }
        public double Dimdli { get { return Convert.ToDouble(Var("DIMDLI")); } set { vars["DIMDLI"] = value; } }
        public double Dimexe { get { return Convert.ToDouble(Var("DIMEXE")); } set { vars["DIMEXE"] = value; } }
        public double Dimexo { get { return Convert.ToDouble(Var("DIMEXO")); } set { vars["DIMEXO"] = value; } }
        public double Dimgap { get { return Convert.ToDouble(Var("DIMGAP")); } set { vars["DIMGAP"] = value; } }
        public double Dimlfac { get { return Convert.ToDouble(Var("DIMLFAC")); } set { vars["DIMLFAC"] = value; } }
        public int Dimdec { get { return Convert.ToInt32(Var("DIMDEC")); } set { vars["DIMDEC"] = (short)value; } }
        /// <summary>
        /// Annotative is always False here and the setter is ignored.
        /// </summary>
        public AnnotativeStates Annotative { get { return AnnotativeStates.False; } set { } }

        /// <summary>Copies the style's variables into the drawing's current DIM* values.</summary>
        internal void CopyTo(SysVarStore store) { foreach (var kv in vars) store.SetRaw(kv.Key, kv.Value); }
        internal void CopyFrom(SysVarStore store) { foreach (var k in SysVarStore.DimVarDefaults.Keys) vars[k] = store.Get(k); }

        internal override void SaveFields(RecordWriter w) { base.SaveFields(w); foreach (var kv in vars) w.Value("dim." + kv.Key, kv.Value); }
        internal override void LoadFields(RecordReader r)
        {
            base.LoadFields(r);
            foreach (var kv in r.WithPrefix("dim."))
            {
                object def;
                vars[kv.Key] = SysVarStore.DimVarDefaults.TryGetValue(kv.Key, out def) ? SysVarStore.Coerce(def, kv.Value) : kv.Value;
            }
        }
    }

    // ---------------- UCS / views / regapps ----------------

    public sealed class UcsTable : SymbolTable { }

    public sealed class UcsTableRecord : SymbolTableRecord
    {
        internal Point3d origin;
        internal Vector3d xaxis = Vector3d.XAxis, yaxis = Vector3d.YAxis;
        public Point3d Origin { get { return origin; } set { origin = value; } }
        public Vector3d XAxis { get { return xaxis; } set { xaxis = value; } }
        public Vector3d YAxis { get { return yaxis; } set { yaxis = value; } }
        internal override void SaveFields(RecordWriter w) { base.SaveFields(w); w.Pt("origin", origin); w.Vec("x", xaxis); w.Vec("y", yaxis); }
        internal override void LoadFields(RecordReader r) { base.LoadFields(r); origin = r.Pt("origin"); xaxis = r.Vec("x", Vector3d.XAxis); yaxis = r.Vec("y", Vector3d.YAxis); }
    }

    public sealed class ViewTable : SymbolTable { }

    public abstract class AbstractViewTableRecord : SymbolTableRecord
    {
        internal Point2d center;
        internal double height = 297, width = 420, twist, lens = 50;
        internal Point3d target;
        internal Vector3d direction = Vector3d.ZAxis;
        internal Point3d ucsOrigin;
        internal Vector3d ucsX = Vector3d.XAxis, ucsY = Vector3d.YAxis;
        internal long ucsRecord;

        public Point2d CenterPoint { get { return center; } set { center = value; } }
        public double Height { get { return height; } set { height = value; } }
        public double Width { get { return width; } set { width = value; } }
        public double ViewTwist { get { return twist; } set { twist = value; } }
        public double LensLength { get { return lens; } set { lens = value; } }
        public Point3d Target { get { return target; } set { target = value; } }
        public Vector3d ViewDirection { get { return direction; } set { direction = value; } }
        /// <summary>
        /// PerspectiveEnabled is always false here and the setter is ignored.
        /// </summary>
        public bool PerspectiveEnabled { get { return false; } set { } }
        public CoordinateSystem3d Ucs { get { return new CoordinateSystem3d(ucsOrigin, ucsX, ucsY); } }
        public ObjectId UcsName { get { return db == null ? ObjectId.Null : db.Id(ucsRecord); } }
        public void SetUcs(ObjectId ucsId)
        {
            var database = ucsId.db;
            var u = database == null ? null : database.Get(ucsId) as UcsTableRecord;
            if (u == null) throw new Runtime.Exception(ErrorStatus.InvalidInput, "not a UCS");
            ucsRecord = ucsId.h; ucsOrigin = u.Origin; ucsX = u.XAxis; ucsY = u.YAxis;
        }
        public void SetUcs(Point3d origin, Vector3d xAxis, Vector3d yAxis) { ucsOrigin = origin; ucsX = xAxis; ucsY = yAxis; ucsRecord = 0; }
        public void SetUcsToWorld() { SetUcs(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis); }

        internal override void SaveFields(RecordWriter w)
        {
            base.SaveFields(w);
            w.Pt2("center", center); w.D("height", height); w.D("width", width); w.D("twist", twist); w.Pt("target", target); w.Vec("direction", direction);
            w.Pt("ucsorigin", ucsOrigin); w.Vec("ucsx", ucsX); w.Vec("ucsy", ucsY); w.Ref("ucs", ucsRecord);
        }
        internal override void LoadFields(RecordReader r)
        {
            base.LoadFields(r);
            center = r.Pt2("center"); height = r.D("height", 297); width = r.D("width", 420); twist = r.D("twist"); target = r.Pt("target");
            direction = r.Vec("direction", Vector3d.ZAxis); ucsOrigin = r.Pt("ucsorigin"); ucsX = r.Vec("ucsx", Vector3d.XAxis); ucsY = r.Vec("ucsy", Vector3d.YAxis); ucsRecord = r.Ref("ucs");
        }
    }

    public sealed class ViewTableRecord : AbstractViewTableRecord
    {
        public ViewTableRecord() { }
        /// <summary>
        /// IsPaperspaceView is always false here and the setter is ignored.
        /// </summary>
        public bool IsPaperspaceView { get { return false; } set { } }
    }

    public sealed class RegAppTable : SymbolTable { }
    public sealed class RegAppTableRecord : SymbolTableRecord { }
}
