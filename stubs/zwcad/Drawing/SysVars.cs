// Stand-in for the ZWCAD host: system variables of a drawing, with the host's defaults. Some are views of the
// drawing (CLAYER, DIMSTYLE, CMLEADERSTYLE, CTAB, CMDNAMES, ...); setting one raises Database.SystemVariableChanged.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using ZwSoft.ZwCAD.DatabaseServices;
using ZwSoft.ZwCAD.Geometry;
using ZwSoft.ZwCAD.Runtime;

namespace ZwcadStandin
{
    internal sealed class SysVarStore
    {
        private readonly Database db;
        private readonly Dictionary<string, object> values = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);

        internal SysVarStore(Database db) { this.db = db; }

        internal static readonly Dictionary<string, object> DimVarDefaults = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase)
        {
            { "DIMSCALE", 1.0 }, { "DIMASZ", 2.5 }, { "DIMTXT", 2.5 }, { "DIMEXE", 1.25 }, { "DIMEXO", 0.625 }, { "DIMGAP", 0.625 },
            { "DIMDLI", 3.75 }, { "DIMDLE", 0.0 }, { "DIMLFAC", 1.0 }, { "DIMCEN", 2.5 }, { "DIMTFAC", 1.0 }, { "DIMRND", 0.0 }, { "DIMTSZ", 0.0 },
            { "DIMDEC", (short)2 }, { "DIMADEC", (short)0 }, { "DIMTAD", (short)1 }, { "DIMTIH", (short)0 }, { "DIMTOH", (short)0 },
            { "DIMLUNIT", (short)2 }, { "DIMTOFL", (short)1 }, { "DIMCLRD", (short)0 }, { "DIMCLRE", (short)0 }, { "DIMCLRT", (short)0 },
            { "DIMZIN", (short)8 }, { "DIMATFIT", (short)3 }, { "DIMTMOVE", (short)0 }, { "DIMJUST", (short)0 }, { "DIMSE1", (short)0 }, { "DIMSE2", (short)0 },
            { "DIMDSEP", "," }, { "DIMPOST", "" }, { "DIMBLK", "" }, { "DIMLDRBLK", "" }, { "DIMTXSTY", "Standard" },
        };

        /// <summary>Name -> default value; the default's type is the variable's type.</summary>
        internal static readonly Dictionary<string, object> Defaults = BuildDefaults();

        private static readonly HashSet<string> ReadOnly = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        {
            "CMDNAMES", "ACADVER", "ZRXVERNUM", "_VERNUM", "DWGNAME", "DWGPREFIX", "DWGTITLED", "TDUUPDATE", "TDINDWG", "TDCREATE", "TDUPDATE",
            "DATE", "CDATE", "EXTMIN", "EXTMAX", "VIEWCTR", "VIEWSIZE", "VIEWTWIST", "CANNOSCALEVALUE", "DIMSTYLE", "UCSORG", "UCSXDIR", "UCSYDIR",
            "ACADPREFIX", "LOGINNAME", "PLATFORM", "PRODUCT", "PROGRAM", "DBMOD", "HANDSEED", "SCREENSIZE", "LOCALE",
        };

        private static Dictionary<string, object> BuildDefaults()
        {
            var d = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            for (int i = 1; i <= 5; i++) { d["USERI" + i] = (short)0; d["USERR" + i] = 0.0; d["USERS" + i] = ""; }
            foreach (var kv in DimVarDefaults) d[kv.Key] = kv.Value;
            object[] list =
            {
                "TILEMODE", (short)1, "CVPORT", (short)2, "CTAB", "Model", "CLAYER", "0", "DIMSTYLE", "ISO-25", "CMLEADERSTYLE", "Standard",
                "TEXTSTYLE", "Standard", "CELTYPE", "ByLayer", "CECOLOR", "BYLAYER", "CELTSCALE", 1.0, "LTSCALE", 1.0, "PSLTSCALE", (short)1,
                "MSLTSCALE", (short)1, "TEXTSIZE", 2.5, "CMDNAMES", "", "OSMODE", (short)4133, "OSNAPCOORD", (short)2, "FILEDIA", (short)1,
                "CMDDIA", (short)1, "ATTDIA", (short)0, "ATTREQ", (short)1, "ATTMODE", (short)1, "PICKSTYLE", (short)1, "PICKBOX", (short)3,
                "PICKFIRST", (short)1, "PICKADD", (short)1, "CMDECHO", (short)1, "EXPERT", (short)0, "ACADVER", "2015", "ZRXVERNUM", "2015.02",
                "_VERNUM", "2015.02", "PRODUCT", "ZWCAD", "PROGRAM", "ZWCAD", "PLATFORM", "Linux (stand-in)", "VIEWTWIST", 0.0,
                "VIEWCTR", new Point3d(210, 148.5, 0), "VIEWSIZE", 297.0, "SCREENSIZE", new Point2d(1000, 700), "TDUUPDATE", 0.0, "TDINDWG", 0.0,
                "TDCREATE", 0.0, "TDUPDATE", 0.0, "DATE", 0.0, "CDATE", 0.0, "SORTENTS", (short)127, "QAFLAGS", (short)0, "ORTHOMODE", (short)0,
                "SNAPMODE", (short)0, "GRIDMODE", (short)0, "POLARMODE", (short)0, "AUTOSNAP", (short)63, "CANNOSCALE", "1:1", "CANNOSCALEVALUE", 1.0,
                "PLINEGEN", (short)0, "PLINEWID", 0.0, "MEASUREMENT", (short)1, "MEASUREINIT", (short)1, "MAXACTVP", (short)64, "LUNITS", (short)2,
                "LUPREC", (short)4, "AUNITS", (short)0, "AUPREC", (short)0, "ANGBASE", 0.0, "ANGDIR", (short)0, "INSUNITS", (short)4,
                "MIRRTEXT", (short)0, "PDMODE", (short)0, "PDSIZE", 0.0, "HPNAME", "ANSI31", "HPSCALE", 1.0, "HPANG", 0.0, "HPASSOC", (short)1,
                "LOGFILEMODE", (short)0, "LOGFILENAME", "", "DWGNAME", "Drawing1.dwg", "DWGPREFIX", "", "DWGTITLED", (short)0, "SDI", (short)0,
                "UCSNAME", "", "UCSORG", new Point3d(0, 0, 0), "UCSXDIR", new Point3d(1, 0, 0), "UCSYDIR", new Point3d(0, 1, 0), "WORLDUCS", (short)1,
                "UCSFOLLOW", (short)0, "UCSICON", (short)3, "REGENMODE", (short)1, "LASTPOINT", new Point3d(0, 0, 0), "EXTMIN", new Point3d(0, 0, 0),
                "EXTMAX", new Point3d(0, 0, 0), "LIMMIN", new Point2d(0, 0), "LIMMAX", new Point2d(420, 297), "ELEVATION", 0.0, "THICKNESS", 0.0,
                "DBMOD", (short)0, "SAVETIME", (short)10, "FILLETRAD", 0.0, "OFFSETDIST", -1.0, "TRACEWID", 1.0, "UNITMODE", (short)0,
                "DIMASSOC", (short)2, "PSTYLEMODE", (short)1, "HIGHLIGHT", (short)1, "BLIPMODE", (short)0, "ACADPREFIX", "", "LOGINNAME", Environment.UserName,
                "PROXYNOTICE", (short)1, "HANDSEED", "1", "LOCALE", "DEU", "CMLSCALE", 20.0, "NOMUTT", (short)0, "ANNOAUTOSCALE", (short)-4,
                "PROJECTNAME", "", "TRUSTEDPATHS", "", "SECURELOAD", (short)0, "DEMANDLOAD", (short)3, "XREFCTL", (short)0, "VISRETAIN", (short)1,
                "LAYLOCKFADECTL", (short)50, "DRAGMODE", (short)2, "DYNMODE", (short)3, "MENUECHO", (short)0, "NOMUTT", (short)0,
            };
            for (int i = 0; i < list.Length; i += 2) d[(string)list[i]] = list[i + 1];
            return d;
        }

        internal static bool Known(string name) { return Defaults.ContainsKey(name); }

        /// <summary>The variable's value (views of the drawing for the computed ones); eInvalidInput for an unknown name.</summary>
        internal object Get(string name)
        {
            if (name == null) throw new ZwSoft.ZwCAD.Runtime.Exception(ErrorStatus.InvalidInput);
            switch (name.ToUpperInvariant())
            {
                case "CLAYER": { var l = db.GetByHandle(db.clayer) as SymbolTableRecord; return l == null ? "0" : l.Name; }
                case "DIMSTYLE": { var s = db.GetByHandle(db.dimstyle) as SymbolTableRecord; return s == null ? "Standard" : s.Name; }
                case "CMLEADERSTYLE": { var s = db.GetByHandle(db.mleaderstyle) as MLeaderStyle; return s == null ? "Standard" : s.Name; }
                case "TEXTSTYLE": { var s = db.GetByHandle(db.textstyle) as SymbolTableRecord; return s == null ? "Standard" : s.Name; }
                case "CELTYPE": { var s = db.GetByHandle(db.celtype) as SymbolTableRecord; return s == null ? "ByLayer" : s.Name; }
                case "CMDNAMES": return Host.CommandNamesOf(db);
                case "DWGNAME": return Host.DrawingNameOf(db);
                case "DWGPREFIX": return Host.DrawingPrefixOf(db);
                case "DWGTITLED": return (short)(string.IsNullOrEmpty(db.filename) ? 0 : 1);
                case "EXTMIN": return db.Extmin;
                case "EXTMAX": return db.Extmax;
                // DATE, TDUUPDATE, TDUPDATE and TDCREATE all give the current time as a Julian
                // date in this stub, whereas ZWCAD keeps the drawing's creation time in TDCREATE
                // and its last save time in TDUPDATE.
                case "DATE": case "TDUUPDATE": case "TDUPDATE": case "TDCREATE": return Julian(DateTime.Now);
                case "CDATE": return double.Parse(DateTime.Now.ToString("yyyyMMdd.HHmmssff", CultureInfo.InvariantCulture), CultureInfo.InvariantCulture);
                // This is always zero in this stub, while ZWCAD reports the total editing time of
                // the drawing.
                case "TDINDWG": return 0.0;
                case "HANDSEED": return db.nextHandle.ToString("X");
                case "ACADPREFIX": return SupportPath.SearchPathText();
            }
            object v;
            if (values.TryGetValue(name, out v)) return v;
            if (Defaults.TryGetValue(name, out v)) return v;
            throw new ZwSoft.ZwCAD.Runtime.Exception(ErrorStatus.InvalidInput, "unknown system variable " + name);
        }

        internal static double Julian(DateTime t) { return t.ToOADate() + 2415018.5; }

        /// <summary>Sets a variable the way SETVAR does: type conversion, read-only check, the drawing effects of
        /// CLAYER/CTAB/TILEMODE/CVPORT/CMLEADERSTYLE, then SystemVariableChanged.</summary>
        internal void Set(string name, object value)
        {
            if (name == null) throw new ZwSoft.ZwCAD.Runtime.Exception(ErrorStatus.InvalidInput);
            string n = name.ToUpperInvariant();
            if (ReadOnly.Contains(n)) throw new ZwSoft.ZwCAD.Runtime.Exception(ErrorStatus.InvalidInput, n + " is read-only");
            switch (n)
            {
                case "CLAYER":
                    {
                        var lt = (SymbolTable)db.Get(db.LayerTableId);
                        var l = lt.Find(Convert.ToString(value, CultureInfo.InvariantCulture));
                        if (l == null) throw new ZwSoft.ZwCAD.Runtime.Exception(ErrorStatus.InvalidInput, "no layer " + value);
                        db.Clayer = l.Id;
                        return;
                    }
                case "CMLEADERSTYLE":
                    {
                        var d = (DBDictionary)db.Get(db.MLeaderStyleDictionaryId);
                        string s = Convert.ToString(value, CultureInfo.InvariantCulture);
                        if (!d.Contains(s)) throw new ZwSoft.ZwCAD.Runtime.Exception(ErrorStatus.InvalidInput, "no multileader style " + s);
                        db.MLeaderstyle = d.GetAt(s);
                        return;
                    }
                case "TEXTSTYLE":
                case "CELTYPE":
                    {
                        var t = (SymbolTable)db.Get(n == "TEXTSTYLE" ? db.TextStyleTableId : db.LinetypeTableId);
                        var r = t.Find(Convert.ToString(value, CultureInfo.InvariantCulture));
                        if (r == null) throw new ZwSoft.ZwCAD.Runtime.Exception(ErrorStatus.InvalidInput, n + " " + value);
                        if (n == "TEXTSTYLE") db.Textstyle = r.Id; else db.Celtype = r.Id;
                        return;
                    }
                case "CTAB":
                    DrawingModel.SwitchLayout(db, Convert.ToString(value, CultureInfo.InvariantCulture));
                    return;
                case "TILEMODE":
                    {
                        int t = Convert.ToInt32(Coerce((short)0, value));
                        if (t != 0 && t != 1) throw new ZwSoft.ZwCAD.Runtime.Exception(ErrorStatus.InvalidInput, "TILEMODE " + value);
                        if (t == 1) DrawingModel.SwitchLayout(db, "Model");
                        else if (Convert.ToInt32(Get("TILEMODE")) == 1) DrawingModel.SwitchLayout(db, DrawingModel.LastPaperLayout(db).name);
                        return;
                    }
                case "CVPORT":
                    DrawingModel.SetCvport(db, Convert.ToInt32(Coerce((short)0, value)));
                    return;
            }
            object def;
            object current;
            // In this stub, a name with no stored value and no default is accepted and stored with
            // the type of the given value, and later Get calls return it; ZWCAD rejects setting an
            // unknown system variable.
            if (!values.TryGetValue(n, out current) && !Defaults.TryGetValue(n, out current)) current = value is string ? (object)"" : value;
            // TILEMODE is the only variable that gets a range check here. For the others, any
            // value that converts to the variable's type is stored, whereas ZWCAD rejects values
            // outside a variable's allowed range.
            values[n] = Coerce(current, value);
            db.RaiseSysVar(n);
        }

        /// <summary>Stores a value without the SETVAR checks and without an event (drawing-internal bookkeeping).</summary>
        internal void SetRaw(string name, object value) { values[name.ToUpperInvariant()] = value; }

        internal IEnumerable<KeyValuePair<string, object>> StoredValues() { return values.ToList(); }

        internal static object Coerce(object like, object value)
        {
            try
            {
                if (like is short) return Convert.ToInt16(value is string ? double.Parse((string)value, CultureInfo.InvariantCulture) : value, CultureInfo.InvariantCulture);
                if (like is int) return Convert.ToInt32(value is string ? double.Parse((string)value, CultureInfo.InvariantCulture) : value, CultureInfo.InvariantCulture);
                if (like is double) return value is string ? double.Parse(((string)value).Replace(',', '.'), CultureInfo.InvariantCulture) : Convert.ToDouble(value, CultureInfo.InvariantCulture);
                if (like is string) return Convert.ToString(value, CultureInfo.InvariantCulture);
                if (like is Point3d) return ToPoint3d(value);
                if (like is Point2d) { var p = ToPoint3d(value); return new Point2d(p.X, p.Y); }
            }
            catch (FormatException) { throw new ZwSoft.ZwCAD.Runtime.Exception(ErrorStatus.InvalidInput, "value " + value); }
            catch (InvalidCastException) { throw new ZwSoft.ZwCAD.Runtime.Exception(ErrorStatus.InvalidInput, "value " + value); }
            catch (OverflowException) { throw new ZwSoft.ZwCAD.Runtime.Exception(ErrorStatus.InvalidInput, "value " + value); }
            return value;
        }

        internal static Point3d ToPoint3d(object value)
        {
            if (value is Point3d) return (Point3d)value;
            if (value is Point2d) { var p = (Point2d)value; return new Point3d(p.X, p.Y, 0); }
            var a = value as Array;
            if (a != null) { var d = a.Cast<object>().Select(x => Convert.ToDouble(x, CultureInfo.InvariantCulture)).ToArray(); return new Point3d(d[0], d[1], d.Length > 2 ? d[2] : 0); }
            throw new ZwSoft.ZwCAD.Runtime.Exception(ErrorStatus.InvalidInput, "not a point");
        }
    }
}
