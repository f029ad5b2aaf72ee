// Stand-in for the ZWCAD host: copying between drawings - inserting a drawing file as a block (INSERT of a .dwg),
// with the named objects the target lacks - and the support file search (FindFile).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Microsoft.Win32;
using ZwSoft.ZwCAD.DatabaseServices;
using ZwSoft.ZwCAD.Geometry;
using ZwSoft.ZwCAD.Runtime;

namespace ZwcadStandin
{
    internal static class DrawingCopy
    {
        /// <summary>Named objects of the source that the target lacks (existing ones win), then the source's model space as
        /// the block definition blockName (replacing the entities of an existing definition of that name).</summary>
        internal static ObjectId InsertAsBlock(Database dest, string blockName, Database src)
        {
            SymbolUtilityServices.ValidateSymbolName(blockName, false);
            CopyNamedObjects(dest, src);
            var bt = (BlockTable)dest.Get(dest.BlockTableId);
            var btr = bt.Find(blockName) as BlockTableRecord;
            if (btr == null)
            {
                btr = new BlockTableRecord { name = blockName };
                bt.Add(btr);
            }
            else
            {
                foreach (var e in btr.Entities().ToList()) e.erased = true;
                btr.entities.Clear();
            }
            var ms = (BlockTableRecord)src.GetByHandle(src.modelSpace);
            btr.origin = SysVarStore.ToPoint3d(SafeVar(src, "INSBASE", Point3d.Origin));
            foreach (var e in ms.Entities().ToList()) CopyEntity(e, btr, null);
            return btr.Id;
        }

        internal static void InsertIntoModelSpace(Database dest, Matrix3d m, Database src)
        {
            CopyNamedObjects(dest, src);
            var ms = (BlockTableRecord)src.GetByHandle(src.modelSpace);
            var target = (BlockTableRecord)dest.GetByHandle(dest.modelSpace);
            foreach (var e in ms.Entities().ToList()) CopyEntity(e, target, m);
        }

        private static object SafeVar(Database db, string name, object def) { try { return db.sysvars.Get(name); } catch (ZwSoft.ZwCAD.Runtime.Exception) { return def; } }

        /// <summary>A copy of the entity (and of its attributes) appended to the target block, names resolved there.</summary>
        internal static Entity CopyEntity(Entity e, BlockTableRecord target, Matrix3d? m)
        {
            var c = (Entity)e.Clone();
            if (e.db != target.db) c.PrepareForOtherDatabase(e);
            if (m.HasValue) c.Transform(m.Value);
            target.AppendEntity(c);
            var br = e as BlockReference;
            if (br != null)
            {
                var nbr = (BlockReference)c;
                foreach (var a in br.Attributes().ToList())
                {
                    var ca = (AttributeReference)a.Clone();
                    if (a.db != target.db) ca.PrepareForOtherDatabase(a);
                    if (m.HasValue) ca.Transform(m.Value);
                    nbr.AttributeCollection.AppendAttribute(ca);
                }
            }
            return c;
        }

        private static void CopyNamedObjects(Database dest, Database src)
        {
            if (ReferenceEquals(dest, src)) return;
            var dlt = (LinetypeTable)dest.Get(dest.LinetypeTableId);
            foreach (LinetypeTableRecord r in ((LinetypeTable)src.Get(src.LinetypeTableId)).Records().ToList())
                if (!dlt.Has(r.Name)) dlt.Add(CloneRecord(r));
            var dl = (LayerTable)dest.Get(dest.LayerTableId);
            foreach (LayerTableRecord r in ((LayerTable)src.Get(src.LayerTableId)).Records().ToList())
                if (!dl.Has(r.Name))
                {
                    var c = CloneRecord(r);
                    var srcLt = src.GetByHandle(r.linetype) as SymbolTableRecord;
                    var lt = srcLt == null ? null : dlt.Find(srcLt.Name);
                    c.linetype = lt == null ? 0 : lt.handle;
                    dl.Add(c);
                }
            CopyTable<TextStyleTableRecord>((SymbolTable)dest.Get(dest.TextStyleTableId), (SymbolTable)src.Get(src.TextStyleTableId));
            CopyTable<DimStyleTableRecord>((SymbolTable)dest.Get(dest.DimStyleTableId), (SymbolTable)src.Get(src.DimStyleTableId));
            CopyTable<RegAppTableRecord>((SymbolTable)dest.Get(dest.RegAppTableId), (SymbolTable)src.Get(src.RegAppTableId));

            var dml = dest.GetByHandle(dest.mleaderDict) as DBDictionary;
            var sml = src.GetByHandle(src.mleaderDict) as DBDictionary;
            if (dml != null && sml != null)
                foreach (var s in sml.Values().OfType<MLeaderStyle>().ToList())
                    if (!dml.Contains(s.Name)) { var c = (MLeaderStyle)s.Clone(); c.textStyle = 0; dml.SetAt(s.Name, c); }

            // block definitions the target lacks: first all (empty), then their contents, so nested inserts resolve
            var dbt = (BlockTable)dest.Get(dest.BlockTableId);
            var created = new List<KeyValuePair<BlockTableRecord, BlockTableRecord>>();
            foreach (BlockTableRecord b in ((BlockTable)src.Get(src.BlockTableId)).Records().ToList())
            {
                // Blocks whose names start with "*" are never copied here, so entities that point
                // at them keep references the target cannot resolve. The host's insert also brings
                // over the anonymous blocks the copied objects use, under new names.
                if (b.IsLayout || b.Name.StartsWith("*") || dbt.Has(b.Name)) continue;
                var nb = new BlockTableRecord { name = b.name, origin = b.origin, explodable = b.explodable, comments = b.comments };
                dbt.Add(nb);
                created.Add(new KeyValuePair<BlockTableRecord, BlockTableRecord>(b, nb));
            }
            foreach (var kv in created) foreach (var e in kv.Key.Entities().ToList()) CopyEntity(e, kv.Value, null);
        }

        private static T CloneRecord<T>(T r) where T : SymbolTableRecord
        {
            return (T)r.Clone();
        }

        private static void CopyTable<T>(SymbolTable dest, SymbolTable src) where T : SymbolTableRecord
        {
            if (dest == null || src == null) return;
            foreach (T r in src.Records().ToList()) if (!dest.Has(r.Name)) dest.Add(CloneRecord(r));
        }
    }

    internal static class PathUtil
    {
        /// <summary>Backslash paths of the plug-in made usable on this system.</summary>
        internal static string Native(string path)
        {
            if (path == null) return null;
            if (Path.DirectorySeparatorChar == '/') path = path.Replace('\\', '/');
            while (path.Contains("//") && !path.StartsWith("//")) path = path.Replace("//", "/");
            return path;
        }

        /// <summary>The file in the folder whose name matches case-insensitively, or null.</summary>
        internal static string FindInFolder(string folder, string name)
        {
            try
            {
                folder = Native(folder);
                if (string.IsNullOrEmpty(folder) || !Directory.Exists(folder)) return null;
                string direct = Path.Combine(folder, name);
                if (File.Exists(direct)) return Path.GetFullPath(direct);
                foreach (var f in Directory.GetFiles(folder))
                    if (string.Equals(Path.GetFileName(f), name, StringComparison.OrdinalIgnoreCase)) return Path.GetFullPath(f);
            }
            catch (IOException) { }
            catch (UnauthorizedAccessException) { }
            return null;
        }
    }

    /// <summary>The support file search of the host.</summary>
    public static class SupportPath
    {
        public const string VersionKey = @"Software\ZWSOFT\ZWCAD\2015";

        /// <summary>HKCU Software\ZWSOFT\ZWCAD\2015\&lt;CurVer&gt; (CurVer as written by the install step).</summary>
        public static string ProductKey
        {
            get
            {
                string cur = "";
                try { using (var k = Registry.CurrentUser.OpenSubKey(VersionKey)) if (k != null) cur = Convert.ToString(k.GetValue("CurVer", "")); }
                catch (System.Exception) { }
                return VersionKey + "\\" + cur;
            }
        }

        /// <summary>The current profile's name: the default value of ...\Profiles, or "Default".</summary>
        public static string ProfileName
        {
            get
            {
                string p = "";
                try { using (var k = Registry.CurrentUser.OpenSubKey(ProductKey + @"\Profiles")) if (k != null) p = Convert.ToString(k.GetValue("", "")); }
                catch (System.Exception) { }
                return string.IsNullOrEmpty(p) ? "Default" : p;
            }
        }

        /// <summary>The profile's support search path (value ZWCAD of ...\Profiles\&lt;profile&gt;\Config).</summary>
        public static string SearchPathText()
        {
            try
            {
                using (var k = Registry.CurrentUser.OpenSubKey(ProductKey + @"\Profiles\" + ProfileName + @"\Config"))
                    if (k != null) return Convert.ToString(k.GetValue("ZWCAD", ""));
            }
            catch (System.Exception) { }
            return "";
        }

        /// <summary>Folders searched in order: the drawing's folder, the profile's search path, the folders of loaded
        /// plug-ins, the host's folder and its Support folder, the current folder.</summary>
        public static IEnumerable<string> Folders(Database db)
        {
            if (db != null && !string.IsNullOrEmpty(db.Filename)) yield return Path.GetDirectoryName(db.Filename);
            foreach (var f in SearchPathText().Split(';')) if (f.Trim().Length > 0) yield return f.Trim();
            foreach (var f in Host.PluginFolders) yield return f;
            string hostDir = Path.GetDirectoryName(typeof(SupportPath).Assembly.Location);
            yield return hostDir;
            yield return Path.Combine(hostDir, "Support");
            yield return Environment.CurrentDirectory;
        }

        /// <summary>The full path of the file, or null.</summary>
        public static string Find(string fileName, Database db)
        {
            if (string.IsNullOrEmpty(fileName)) return null;
            string native = PathUtil.Native(fileName);
            if (Path.IsPathRooted(native) || native.Contains("/"))
            {
                if (File.Exists(native)) return Path.GetFullPath(native);
                if (Path.IsPathRooted(native)) return null;
            }
            string name = Path.GetFileName(native);
            foreach (var folder in Folders(db))
            {
                var f = PathUtil.FindInFolder(folder, name);
                if (f != null) return f;
            }
            return null;
        }
    }
}
