// Stand-in for the ZWCAD host: drawing files. The stand-in reads and writes its own plain text format instead of
// DWG; ".dwg" files that the plug-in opens or inserts are such text files.
//
// FORMAT (UTF-8, one object per line):
//   line 1:  ZWCAD-STANDIN-DRAWING 1
//   lines starting with '#' are comments; empty lines are ignored.
//   HEADER <TAB> key=value ...      handles of the tables/dictionaries and of the current layer, dimension style,
//                                   multileader style, text style, linetype; handseed (next free handle)
//   SYSVAR <TAB> name=N <TAB> value=T:V     a stored system variable; T is I (short), L (int), D (double),
//                                   S (string), P3 or P2 (point); the same typed values are used for dim.* fields
//   <Type> <TAB> h=HEX <TAB> owner=HEX [<TAB> key=K] <TAB> field=value ...
//        one object: Type is the managed class name (LayerTableRecord, BlockTableRecord, Line, Polyline, Circle,
//        Arc, DBText, MText, BlockReference, AttributeDefinition, AttributeReference, RotatedDimension, Viewport,
//        Layout, Group, MLeaderStyle, DBDictionary, ...); h is its handle, owner the handle of the table, block,
//        block reference or dictionary that holds it (key = its dictionary key). Children follow their owner in
//        their order. Fields: numbers with '.' decimals; points "x,y,z"; booleans 0/1; colours "aci:N" or
//        "rgb:R,G,B"; references to other objects by handle or, for layers, linetypes, blocks and styles, by name;
//        xdata as x0=code:value, x1=... . In values, \t \n \r \\ stand for tab, newline, return and backslash.
//   A file WITHOUT a HEADER line (written by hand) adds its objects to a new standard drawing: h and owner may be
//   left out (objects go to their table/dictionary, entities to model space; a line may name an owner by the h of
//   an earlier line, e.g. the entities of a block definition), and a named object the standard drawing already has
//   (layer 0, dimension style Standard, ...) takes the line's values.
//
// Example (hand-written; fields are separated by TABs):
//   ZWCAD-STANDIN-DRAWING 1
//   LayerTableRecord	name=WALL	color=aci:1
//   DimStyleTableRecord	name=DIM_PSTemplate	dim.DIMSCALE=D:1	dim.DIMTXT=D:2.5
//   MLeaderStyle	name=ML_PSTemplate	arrowsize=2.5	textheight=3.5
//   BlockTableRecord	h=100	name=DOOR	origin=0,0,0
//   Line	owner=100	start=0,0,0	end=1,0,0
//   AttributeDefinition	owner=100	tag=NR	prompt=Number	text=1	position=0,1,0	height=2.5
//   BlockReference	block=DOOR	position=10,10,0	rotation=0	sx=1	sy=1	sz=1
//   Line	layer=WALL	start=0,0,0	end=100,0,0
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using ZwSoft.ZwCAD.Colors;
using ZwSoft.ZwCAD.DatabaseServices;
using ZwSoft.ZwCAD.Geometry;
using ZwSoft.ZwCAD.Runtime;

namespace ZwcadStandin
{
    internal sealed class RecordWriter
    {
        private readonly StringBuilder sb = new StringBuilder();
        internal static string Num(double d) { return d.ToString("R", CultureInfo.InvariantCulture); }
        internal static string Esc(string s)
        {
            if (s == null) return "";
            return s.Replace("\\", "\\\\").Replace("\t", "\\t").Replace("\n", "\\n").Replace("\r", "\\r");
        }
        internal void Raw(string key, string value) { sb.Append('\t').Append(key).Append('=').Append(value); }
        internal void Str(string key, string value) { Raw(key, Esc(value)); }
        internal void D(string key, double v) { Raw(key, Num(v)); }
        internal void Int(string key, int v) { Raw(key, v.ToString(CultureInfo.InvariantCulture)); }
        internal void Bool(string key, bool v) { Raw(key, v ? "1" : "0"); }
        internal void Pt(string key, Point3d p) { Raw(key, Num(p.X) + "," + Num(p.Y) + "," + Num(p.Z)); }
        internal void Pt2(string key, Point2d p) { Raw(key, Num(p.X) + "," + Num(p.Y)); }
        internal void Vec(string key, Vector3d v) { Raw(key, Num(v.X) + "," + Num(v.Y) + "," + Num(v.Z)); }
        internal void Ref(string key, long h) { if (h != 0) Raw(key, h.ToString("X")); }
        internal void Color(string key, Color c)
        {
            if (c == null || c.IsByLayer) Raw(key, "bylayer");
            else if (c.IsByBlock) Raw(key, "byblock");
            else if (c.ColorMethod == ColorMethod.ByColor) Raw(key, "rgb:" + c.Red + "," + c.Green + "," + c.Blue);
            else Raw(key, "aci:" + c.ColorIndex);
        }
        internal void Value(string key, object v)
        {
            if (v is short) Raw(key, "I:" + ((short)v).ToString(CultureInfo.InvariantCulture));
            else if (v is int) Raw(key, "L:" + ((int)v).ToString(CultureInfo.InvariantCulture));
            else if (v is double) Raw(key, "D:" + Num((double)v));
            else if (v is Point3d) { var p = (Point3d)v; Raw(key, "P3:" + Num(p.X) + "," + Num(p.Y) + "," + Num(p.Z)); }
            else if (v is Point2d) { var p = (Point2d)v; Raw(key, "P2:" + Num(p.X) + "," + Num(p.Y)); }
            else Raw(key, "S:" + Esc(Convert.ToString(v, CultureInfo.InvariantCulture)));
        }
        public override string ToString() { return sb.ToString(); }
    }

    internal sealed class RecordReader
    {
        private readonly Dictionary<string, string> fields = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        private readonly List<KeyValuePair<string, string>> ordered = new List<KeyValuePair<string, string>>();
        private readonly Func<long, long> map;

        internal RecordReader(IEnumerable<string> parts, Func<long, long> map)
        {
            this.map = map;
            foreach (var p in parts)
            {
                int i = p.IndexOf('=');
                if (i < 0) continue;
                string k = p.Substring(0, i), v = Unesc(p.Substring(i + 1));
                fields[k] = v;
                ordered.Add(new KeyValuePair<string, string>(k, v));
            }
        }

        internal static string Unesc(string s)
        {
            if (s.IndexOf('\\') < 0) return s;
            var sb = new StringBuilder();
            for (int i = 0; i < s.Length; i++)
            {
                char c = s[i];
                if (c == '\\' && i + 1 < s.Length)
                {
                    char n = s[++i];
                    sb.Append(n == 't' ? '\t' : n == 'n' ? '\n' : n == 'r' ? '\r' : n);
                }
                else sb.Append(c);
            }
            return sb.ToString();
        }

        internal static double Num(string s) { return double.Parse(s, CultureInfo.InvariantCulture); }
        internal bool Has(string key) { return fields.ContainsKey(key); }
        internal string Str(string key, string def) { string v; return fields.TryGetValue(key, out v) ? v : def; }
        internal double D(string key, double def = 0) { string v; return fields.TryGetValue(key, out v) ? Num(v) : def; }
        internal int Int(string key, int def) { string v; return fields.TryGetValue(key, out v) ? int.Parse(v, CultureInfo.InvariantCulture) : def; }
        internal bool Bool(string key, bool def = false) { string v; return fields.TryGetValue(key, out v) ? v == "1" || v.Equals("true", StringComparison.OrdinalIgnoreCase) : def; }
        internal Point3d Pt(string key) { string v; return fields.TryGetValue(key, out v) ? new Point3d(v.Split(',').Select(Num).ToArray()) : Point3d.Origin; }
        internal Point2d Pt2(string key) { string v; if (!fields.TryGetValue(key, out v)) return Point2d.Origin; var d = v.Split(',').Select(Num).ToArray(); return new Point2d(d[0], d[1]); }
        internal Vector3d Vec(string key, Vector3d def) { string v; return fields.TryGetValue(key, out v) ? new Vector3d(v.Split(',').Select(Num).ToArray()) : def; }
        internal long Ref(string key) { string v; return fields.TryGetValue(key, out v) && v.Length > 0 ? MapHandle(Convert.ToInt64(v, 16)) : 0; }
        internal long MapHandle(long h) { return map == null ? h : map(h); }
        internal Color Color(string key, short def)
        {
            string v;
            if (!fields.TryGetValue(key, out v)) return ZwSoft.ZwCAD.Colors.Color.FromColorIndex(def == 256 ? ColorMethod.ByLayer : ColorMethod.ByAci, def);
            if (v == "bylayer") return ZwSoft.ZwCAD.Colors.Color.FromColorIndex(ColorMethod.ByLayer, 256);
            if (v == "byblock") return ZwSoft.ZwCAD.Colors.Color.FromColorIndex(ColorMethod.ByBlock, 0);
            if (v.StartsWith("rgb:")) { var c = v.Substring(4).Split(',').Select(byte.Parse).ToArray(); return ZwSoft.ZwCAD.Colors.Color.FromRgb(c[0], c[1], c[2]); }
            return ZwSoft.ZwCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, short.Parse(v.Substring(4), CultureInfo.InvariantCulture));
        }
        internal static object Value(string v)
        {
            int i = v.IndexOf(':');
            string t = i < 0 ? "S" : v.Substring(0, i), s = i < 0 ? v : v.Substring(i + 1);
            switch (t)
            {
                case "I": return short.Parse(s, CultureInfo.InvariantCulture);
                case "L": return int.Parse(s, CultureInfo.InvariantCulture);
                case "D": return Num(s);
                case "P3": return new Point3d(s.Split(',').Select(Num).ToArray());
                case "P2": { var d = s.Split(',').Select(Num).ToArray(); return new Point2d(d[0], d[1]); }
                default: return s;
            }
        }
        internal IEnumerable<KeyValuePair<string, object>> WithPrefix(string prefix)
        {
            foreach (var kv in ordered)
                if (kv.Key.StartsWith(prefix, StringComparison.OrdinalIgnoreCase))
                    yield return new KeyValuePair<string, object>(kv.Key.Substring(prefix.Length), prefix == "cell." ? (object)kv.Value : Value(kv.Value));
        }
        internal List<TypedValue> XData()
        {
            var list = new List<TypedValue>();
            for (int i = 0; fields.ContainsKey("x" + i); i++)
            {
                string v = fields["x" + i];
                int c = v.IndexOf(':');
                short code = short.Parse(v.Substring(0, c), CultureInfo.InvariantCulture);
                string s = v.Substring(c + 1);
                object val;
                if (code == 1070) val = short.Parse(s, CultureInfo.InvariantCulture);
                else if (code == 1071) val = int.Parse(s, CultureInfo.InvariantCulture);
                else if (code >= 1040 && code <= 1042) val = Num(s);
                else if (code >= 1010 && code <= 1013) val = new Point3d(s.Split(',').Select(Num).ToArray());
                else val = s;
                list.Add(new TypedValue(code, val));
            }
            return list;
        }
    }

    internal static class DrawingFile
    {
        internal const string Magic = "ZWCAD-STANDIN-DRAWING 1";

        private static readonly Dictionary<string, Type> types = typeof(DBObject).Assembly.GetTypes()
            .Where(t => typeof(DBObject).IsAssignableFrom(t) && !t.IsAbstract && t.Namespace == "ZwSoft.ZwCAD.DatabaseServices")
            .ToDictionary(t => t.Name, t => t);

        internal static void Save(Database db, string path)
        {
            var lines = new List<string> { Magic, "# ZWCAD stand-in drawing (plain text, one object per line; see the stand-in's DrawingFile.cs for the format)" };
            var h = new RecordWriter();
            h.Ref("blocktable", db.blockTable); h.Ref("layertable", db.layerTable); h.Ref("linetypetable", db.linetypeTable);
            h.Ref("textstyletable", db.textStyleTable); h.Ref("dimstyletable", db.dimStyleTable); h.Ref("ucstable", db.ucsTable);
            h.Ref("viewtable", db.viewTable); h.Ref("regapptable", db.regAppTable); h.Ref("nod", db.namedDict); h.Ref("groups", db.groupDict);
            h.Ref("layouts", db.layoutDict); h.Ref("mleaderstyles", db.mleaderDict); h.Ref("modelspace", db.modelSpace);
            h.Ref("clayer", db.clayer); h.Ref("dimstyle", db.dimstyle); h.Ref("mleaderstyle", db.mleaderstyle); h.Ref("textstyle", db.textstyle);
            h.Ref("celtype", db.celtype); h.Raw("handseed", db.nextHandle.ToString("X"));
            lines.Add("HEADER" + h);
            foreach (var kv in db.sysvars.StoredValues())
            {
                var w = new RecordWriter();
                w.Str("name", kv.Key); w.Value("value", kv.Value);
                lines.Add("SYSVAR" + w);
            }
            var written = new HashSet<long>();
            // tables first (layers before the entities that name them), the block table last
            foreach (long t in new[] { db.linetypeTable, db.layerTable, db.textStyleTable, db.dimStyleTable, db.regAppTable, db.ucsTable, db.viewTable })
                Walk(db, t, null, lines, written);
            Walk(db, db.namedDict, null, lines, written);
            Walk(db, db.blockTable, null, lines, written);
            // The drawing is written as UTF-8 text without a byte order mark, whereas ZWCAD saves
            // a binary DWG.
            File.WriteAllLines(path, lines, new UTF8Encoding(false));
        }

        private static void Walk(Database db, long handle, string key, List<string> lines, HashSet<long> written)
        {
            var o = db.GetByHandle(handle);
            if (o == null || o.erased || !written.Add(handle)) return;
            lines.Add(Line(o, key));
            if (o is SymbolTable) foreach (long c in ((SymbolTable)o).records) Walk(db, c, null, lines, written);
            else if (o is BlockTableRecord)
            {
                foreach (long c in ((BlockTableRecord)o).entities)
                {
                    Walk(db, c, null, lines, written);
                    var br = db.GetByHandle(c) as BlockReference;
                    if (br != null) foreach (long a in br.attributes) Walk(db, a, null, lines, written);
                }
            }
            else if (o is DBDictionary)
            {
                foreach (var e in ((DBDictionary)o).entries) Walk(db, e.Value, e.Key, lines, written);
            }
        }

        internal static string Describe(DBObject o) { return Line(o, null); }

        private static string Line(DBObject o, string key)
        {
            var w = new RecordWriter();
            w.Raw("h", o.handle.ToString("X"));
            w.Raw("owner", o.ownerId.IsNull ? "0" : o.ownerId.h.ToString("X"));
            if (key != null) w.Str("key", key);
            o.SaveFields(w);
            if (o.xdata != null)
                for (int i = 0; i < o.xdata.Count; i++)
                {
                    var tv = o.xdata[i];
                    string v = tv.Value is Point3d ? RecordWriter.Num(((Point3d)tv.Value).X) + "," + RecordWriter.Num(((Point3d)tv.Value).Y) + "," + RecordWriter.Num(((Point3d)tv.Value).Z)
                        : tv.Value is double ? RecordWriter.Num((double)tv.Value) : Convert.ToString(tv.Value, CultureInfo.InvariantCulture);
                    w.Str("x" + i, tv.TypeCode + ":" + v);
                }
            return o.GetType().Name + w;
        }

        internal static void Load(Database db, string path)
        {
            var lines = File.ReadAllLines(path, Encoding.UTF8);
            if (lines.Length == 0 || lines[0].Trim() != Magic)
                throw new ZwSoft.ZwCAD.Runtime.Exception(ErrorStatus.InvalidDwgVersion, path + " is not a stand-in drawing file (first line must be '" + Magic + "')");
            // A file without HEADER line (written by hand) adds its objects to a new standard drawing.
            bool complete = lines.Any(l => l.StartsWith("HEADER\t", StringComparison.Ordinal) || l == "HEADER");
            if (!complete) DefaultDrawing.Build(db);
            var handleMap = new Dictionary<long, long>();
            Func<long, long> map = complete ? (Func<long, long>)null : (h => { long a; return handleMap.TryGetValue(h, out a) ? a : h; });
            var loaded = new List<DBObject>();
            db.loading = true;
            try
            {
                for (int n = 1; n < lines.Length; n++)
                {
                    string line = lines[n];
                    if (line.Trim().Length == 0 || line[0] == '#') continue;
                    var parts = line.Split('\t');
                    var r = new RecordReader(parts.Skip(1), map);
                    if (parts[0] == "HEADER")
                    {
                        db.blockTable = r.Ref("blocktable"); db.layerTable = r.Ref("layertable"); db.linetypeTable = r.Ref("linetypetable");
                        db.textStyleTable = r.Ref("textstyletable"); db.dimStyleTable = r.Ref("dimstyletable"); db.ucsTable = r.Ref("ucstable");
                        db.viewTable = r.Ref("viewtable"); db.regAppTable = r.Ref("regapptable"); db.namedDict = r.Ref("nod"); db.groupDict = r.Ref("groups");
                        db.layoutDict = r.Ref("layouts"); db.mleaderDict = r.Ref("mleaderstyles"); db.modelSpace = r.Ref("modelspace");
                        db.clayer = r.Ref("clayer"); db.dimstyle = r.Ref("dimstyle"); db.mleaderstyle = r.Ref("mleaderstyle"); db.textstyle = r.Ref("textstyle");
                        db.celtype = r.Ref("celtype");
                        db.nextHandle = Math.Max(db.nextHandle, Convert.ToInt64(r.Str("handseed", "1"), 16));
                        continue;
                    }
                    if (parts[0] == "SYSVAR")
                    {
                        db.sysvars.SetRaw(r.Str("name", ""), RecordReader.Value(r.Str("value", "S:")));
                        continue;
                    }
                    Type t;
                    if (!types.TryGetValue(parts[0], out t)) throw new ZwSoft.ZwCAD.Runtime.Exception(ErrorStatus.InvalidInput, path + " line " + (n + 1) + ": unknown object type " + parts[0]);
                    var o = (DBObject)Activator.CreateInstance(t, true);
                    o.LoadFields(r);
                    o.xdata = r.XData();
                    if (o.xdata.Count == 0) o.xdata = null;
                    long fileHandle = r.Has("h") ? Convert.ToInt64(r.Str("h", "0"), 16) : 0;
                    long owner = r.Ref("owner");
                    string key = r.Str("key", null);
                    if (!complete)
                    {
                        if (owner == 0) owner = DefaultOwner(db, o);
                        var named = o as INamedEntry;
                        if (key == null && named != null) key = named.EntryName;
                        // a named object that the standard drawing has already takes the file's values
                        DBObject existing = null;
                        var table = db.GetByHandle(owner) as SymbolTable;
                        var dict = db.GetByHandle(owner) as DBDictionary;
                        if (table != null && o is SymbolTableRecord) existing = table.Find(((SymbolTableRecord)o).name);
                        else if (dict != null && key != null && dict.Contains(key)) existing = db.Get(dict.GetAt(key));
                        if (existing != null)
                        {
                            existing.LoadFields(r);
                            if (fileHandle != 0) handleMap[fileHandle] = existing.handle;
                            loaded.Add(existing);
                            continue;
                        }
                        db.AddObject(o, db.Id(owner), 0, false);
                        if (fileHandle != 0) handleMap[fileHandle] = o.handle;
                    }
                    else db.AddObject(o, db.Id(owner), fileHandle, false);
                    var container = db.GetByHandle(owner) as IContainer;
                    if (container != null) container.AddChild(o, key);
                    loaded.Add(o);
                }
            }
            finally { db.loading = false; }
            foreach (var o in loaded) o.OnAddedToDatabase();
            FixCurrentPaperSpace(db);
        }

        /// <summary>Where an object of a hand-written file goes when its line names no owner.</summary>
        private static long DefaultOwner(Database db, DBObject o)
        {
            if (o is Entity) return db.modelSpace;
            if (o is LayerTableRecord) return db.layerTable;
            if (o is LinetypeTableRecord) return db.linetypeTable;
            if (o is TextStyleTableRecord) return db.textStyleTable;
            if (o is DimStyleTableRecord) return db.dimStyleTable;
            if (o is UcsTableRecord) return db.ucsTable;
            if (o is ViewTableRecord) return db.viewTable;
            if (o is RegAppTableRecord) return db.regAppTable;
            if (o is BlockTableRecord) return db.blockTable;
            if (o is Layout) return db.layoutDict;
            if (o is Group) return db.groupDict;
            if (o is MLeaderStyle) return db.mleaderDict;
            if (o is PlotSettings)
            {
                var nod = (DBDictionary)db.GetByHandle(db.namedDict);
                return nod.GetAt("ACAD_PLOTSETTINGS").h;
            }
            return db.namedDict;
        }

        private static void FixCurrentPaperSpace(Database db)
        {
            if (db.layoutDict == 0) return;
            var cur = DrawingModel.CurrentLayout(db);
            if (cur == null)
            {
                db.sysvars.SetRaw("CTAB", "Model");
                db.sysvars.SetRaw("TILEMODE", (short)1);
            }
        }
    }
}
