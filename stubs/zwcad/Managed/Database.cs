// Stand-in for the ZWCAD host API: ZwSoft.ZwCAD.DatabaseServices.Database - the in-memory drawing that both the
// managed API and the COM objects (ZWCAD.Zcad*) work on - plus HostApplicationServices and SymbolUtilityServices.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using ZwSoft.ZwCAD.Geometry;
using ZwSoft.ZwCAD.Runtime;
using ZwcadStandin;

namespace ZwSoft.ZwCAD.DatabaseServices
{
    public enum DwgVersion { Current = 0, AC1015 = 23, AC1018 = 25, AC1021 = 27, AC1024 = 29, AC1027 = 31, Newest = 31 }
    public enum FileOpenMode { OpenForReadAndReadShare = 1, OpenForReadAndWriteNoShare = 2, OpenForReadAndAllShare = 3, OpenTryForReadShare = 4 }

    public sealed class Database : DisposableWrapper
    {
        internal readonly Dictionary<long, DBObject> objects = new Dictionary<long, DBObject>();
        internal long nextHandle = 1;
        internal readonly SysVarStore sysvars;
        private readonly TransactionManager tm;
        internal long blockTable, layerTable, linetypeTable, textStyleTable, dimStyleTable, ucsTable, viewTable, regAppTable;
        internal long namedDict, groupDict, layoutDict, mleaderDict;
        internal long modelSpace;
        internal long clayer, dimstyle, mleaderstyle, textstyle, celtype;
        internal string filename = "";
        internal bool loading;

        /// <summary>A new drawing: with buildDefaultDrawing the standard tables, layer 0, Model and Layout1.</summary>
        public Database(bool buildDefaultDrawing, bool noDocument)
        {
            tm = new TransactionManager(this);
            sysvars = new SysVarStore(this);
            if (buildDefaultDrawing) DefaultDrawing.Build(this);
        }

        internal Database() : this(false, true) { }

        public TransactionManager TransactionManager { get { return tm; } }
        public string Filename { get { return filename; } }
        public string OriginalFileName { get { return filename; } }

        // ---- well-known objects ----
        public ObjectId BlockTableId { get { return Id(blockTable); } }
        public ObjectId LayerTableId { get { return Id(layerTable); } }
        public ObjectId LinetypeTableId { get { return Id(linetypeTable); } }
        public ObjectId TextStyleTableId { get { return Id(textStyleTable); } }
        public ObjectId DimStyleTableId { get { return Id(dimStyleTable); } }
        public ObjectId UcsTableId { get { return Id(ucsTable); } }
        public ObjectId ViewTableId { get { return Id(viewTable); } }
        public ObjectId RegAppTableId { get { return Id(regAppTable); } }
        public ObjectId NamedObjectsDictionaryId { get { return Id(namedDict); } }
        public ObjectId GroupDictionaryId { get { return Id(groupDict); } }
        public ObjectId LayoutDictionaryId { get { return Id(layoutDict); } }
        public ObjectId MLeaderStyleDictionaryId { get { return Id(mleaderDict); } }

        internal ObjectId Id(long h) { return h == 0 ? ObjectId.Null : new ObjectId(this, h); }

        /// <summary>The current layer (CLAYER).</summary>
        public ObjectId Clayer
        {
            get { return Id(clayer); }
            set
            {
                var l = Get(value) as LayerTableRecord;
                if (l == null) throw new Runtime.Exception(ErrorStatus.InvalidInput, "not a layer");
                if (l.IsFrozen) throw new Runtime.Exception(ErrorStatus.InvalidInput, "the current layer cannot be frozen");
                clayer = value.h; RaiseSysVar("CLAYER");
            }
        }
        public ObjectId Dimstyle
        {
            get { return Id(dimstyle); }
            set { if (!(Get(value) is DimStyleTableRecord)) throw new Runtime.Exception(ErrorStatus.InvalidInput); dimstyle = value.h; ((DimStyleTableRecord)Get(value)).CopyTo(sysvars); RaiseSysVar("DIMSTYLE"); }
        }
        public ObjectId MLeaderstyle
        {
            get { return Id(mleaderstyle); }
            set { if (!(Get(value) is MLeaderStyle)) throw new Runtime.Exception(ErrorStatus.InvalidInput); mleaderstyle = value.h; RaiseSysVar("CMLEADERSTYLE"); }
        }
        public ObjectId Textstyle { get { return Id(textstyle); } set { textstyle = value.h; RaiseSysVar("TEXTSTYLE"); } }
        public ObjectId Celtype { get { return Id(celtype); } set { celtype = value.h; RaiseSysVar("CELTYPE"); } }

        public bool TileMode
        {
            get { return Convert.ToInt32(sysvars.Get("TILEMODE")) == 1; }
            set { sysvars.Set("TILEMODE", value ? 1 : 0); }
        }

        /// <summary>Model space when TILEMODE is 1 or a floating viewport is active, else the active paper space.</summary>
        public ObjectId CurrentSpaceId
        {
            get
            {
                if (TileMode || Convert.ToInt32(sysvars.Get("CVPORT")) > 1) return Id(modelSpace);
                var bt = (BlockTable)Get(BlockTableId);
                return bt[BlockTableRecord.PaperSpace];
            }
        }

        public Point3d Extmin { get { return Extents(Id(modelSpace)).MinPoint; } }
        public Point3d Extmax { get { return Extents(Id(modelSpace)).MaxPoint; } }
        public Point3d Pextmin { get { return Extents(((BlockTable)Get(BlockTableId))[BlockTableRecord.PaperSpace]).MinPoint; } }
        public Point3d Pextmax { get { return Extents(((BlockTable)Get(BlockTableId))[BlockTableRecord.PaperSpace]).MaxPoint; } }

        private Extents3d Extents(ObjectId space)
        {
            var btr = (BlockTableRecord)Get(space);
            var e = new Extents3d();
            foreach (var ent in btr.Entities()) { if (ent is Viewport) continue; var x = ent.BoundsOrNull(); if (x.HasValue) e.AddExtents(x.Value); }
            if (!e.IsValid) return new Extents3d(new Point3d(1e20, 1e20, 1e20), new Point3d(-1e20, -1e20, -1e20));
            return e;
        }

        public double Dimscale { get { return Convert.ToDouble(sysvars.Get("DIMSCALE")); } set { sysvars.Set("DIMSCALE", value); } }
        public double Ltscale { get { return Convert.ToDouble(sysvars.Get("LTSCALE")); } set { sysvars.Set("LTSCALE", value); } }
        /// <summary>
        /// This is always false in the stub, whereas the host reports the drawing's ANNOTATIVEDWG
        /// setting.
        /// </summary>
        public bool AnnotativeDwg { get { return false; } }
        public ObjectContextManager ObjectContextManager { get { return new ObjectContextManager(); } }
        public short Measurement { get { return Convert.ToInt16(sysvars.Get("MEASUREMENT")); } }

        // ---- events ----
        public event ObjectEventHandler ObjectAppended;
        public event ObjectEventHandler ObjectModified;
        public event ObjectErasedEventHandler ObjectErased;
        public event SystemVariableChangedEventHandler SystemVariableChanged;

        internal void RaiseAppended(DBObject o) { var h = ObjectAppended; if (h != null) h(this, new ObjectEventArgs(o)); }
        internal void RaiseObjectModified(DBObject o) { var h = ObjectModified; if (h != null) h(this, new ObjectEventArgs(o)); }
        internal void RaiseObjectErased(DBObject o, bool erased) { var h = ObjectErased; if (h != null) h(this, new ObjectErasedEventArgs(o, erased)); }
        internal void RaiseSysVar(string name) { var h = SystemVariableChanged; if (h != null) h(this, new SystemVariableChangedEventArgs(name, true)); }

        // ---- object table ----
        internal DBObject Get(ObjectId id)
        {
            if (id.IsNull) return null;
            DBObject o;
            objects.TryGetValue(id.h, out o);
            return o;
        }

        internal DBObject GetByHandle(long h) { DBObject o; objects.TryGetValue(h, out o); return o; }

        /// <summary>Makes the object database-resident with a new handle (or the given one) and owner.</summary>
        internal ObjectId AddObject(DBObject o, ObjectId owner, long wantedHandle = 0, bool notify = true)
        {
            if (o.db != null && o.handle != 0)
            {
                if (o.db == this) throw new Runtime.Exception(ErrorStatus.InvalidInput, "object is already in the database");
                throw new Runtime.Exception(ErrorStatus.InvalidInput, "object belongs to another database");
            }
            long h = wantedHandle != 0 ? wantedHandle : nextHandle;
            if (objects.ContainsKey(h)) h = nextHandle;
            if (h >= nextHandle) nextHandle = h + 1;
            o.db = this; o.handle = h; o.ownerId = owner;
            objects[h] = o;
            if (!loading) o.OnAddedToDatabase();
            if (notify) { var ev = ObjectAppended; if (ev != null) ev(this, new ObjectEventArgs(o)); }
            return o.Id;
        }

        /// <summary>Removes a newly created object again (transaction abort).</summary>
        internal void Detach(DBObject o)
        {
            if (o.db != this) return;
            var owner = Get(o.ownerId) as IContainer;
            if (owner != null) owner.RemoveChild(o.Id);
            objects.Remove(o.handle);
            o.db = null; o.handle = 0;
        }

        internal bool IsSystemObject(DBObject o)
        {
            long h = o.handle;
            if (h == blockTable || h == layerTable || h == linetypeTable || h == textStyleTable || h == dimStyleTable || h == ucsTable
                || h == viewTable || h == regAppTable || h == namedDict || h == groupDict || h == layoutDict || h == mleaderDict || h == modelSpace) return true;
            var l = o as LayerTableRecord;
            if (l != null && (l.Name == "0" || h == clayer)) return true;
            var lt = o as LinetypeTableRecord;
            if (lt != null && (lt.Name.Equals("ByLayer", StringComparison.OrdinalIgnoreCase) || lt.Name.Equals("ByBlock", StringComparison.OrdinalIgnoreCase) || lt.Name.Equals("Continuous", StringComparison.OrdinalIgnoreCase))) return true;
            var b = o as BlockTableRecord;
            if (b != null && b.Name.StartsWith(BlockTableRecord.PaperSpace, StringComparison.OrdinalIgnoreCase)) return true;
            return false;
        }

        /// <summary>Opens an object (the live instance). Checks erased state and layer locks like the host does.</summary>
        internal DBObject Open(ObjectId id, OpenMode mode, bool openErased, bool forceOnLockedLayer, Transaction tr)
        {
            if (id.IsNull) throw new Runtime.Exception(ErrorStatus.NullObjectId);
            if (id.db != this) return id.db.Open(id, mode, openErased, forceOnLockedLayer, tr);
            var o = Get(id);
            if (o == null) throw new Runtime.Exception(ErrorStatus.UnknownHandle, "handle " + id.Handle);
            if (o.erased && !openErased) throw new Runtime.Exception(ErrorStatus.WasErased);
            if (mode == OpenMode.ForWrite)
            {
                var ent = o as Entity;
                if (ent != null && !forceOnLockedLayer && ent.OnLockedLayer()) throw new Runtime.Exception(ErrorStatus.OnLockedLayer);
                if (tr != null) tr.NoteWrite(o);
            }
            return o;
        }

        /// <summary>
        /// The createIfNotFound and identifier arguments are ignored here, so an unknown handle
        /// always throws eUnknownHandle. The host API instead returns a new id for that handle when
        /// createIfNotFound is true.
        /// </summary>
        public ObjectId GetObjectId(bool createIfNotFound, Handle objHandle, int identifier)
        {
            if (objects.ContainsKey(objHandle.Value)) return Id(objHandle.Value);
            throw new Runtime.Exception(ErrorStatus.UnknownHandle, "handle " + objHandle);
        }

        public bool TryGetObjectId(Handle objHandle, out ObjectId id)
        {
            if (objects.ContainsKey(objHandle.Value)) { id = Id(objHandle.Value); return true; }
            id = ObjectId.Null; return false;
        }

        // ---- files ----
        /// <summary>Reads a drawing file (the stand-in's text format) into this (empty) database.</summary>
        public void ReadDwgFile(string fileName, FileShare fileSharing, bool allowCPConversion, string password)
        {
            ReadDwgFile(fileName);
        }
        public void ReadDwgFile(string fileName, FileOpenMode mode, bool allowCPConversion, string password)
        {
            ReadDwgFile(fileName);
        }
        /// <summary>
        /// Both public overloads drop their sharing mode, code-page flag and password. The file
        /// read here is the stub's own text format, not a DWG file as the host reads.
        /// </summary>
        private void ReadDwgFile(string fileName)
        {
            string path = PathUtil.Native(fileName);
            if (!File.Exists(path)) throw new Runtime.Exception(ErrorStatus.FileNotFound, fileName);
            objects.Clear();
            DrawingFile.Load(this, path);
            filename = Path.GetFullPath(path);
        }

        /// <summary>The drawing's password/signature settings: the stand-in's drawings have none.</summary>
        public object SecurityParameters { get { return null; } }
        public void SaveAs(string fileName, DwgVersion version) { SaveAs(fileName, false, version, null); }
        /// <summary>
        /// The version, backup flag and security argument are ignored, and the stub always writes
        /// its own text format. The host writes a DWG file of the requested version.
        /// </summary>
        public void SaveAs(string fileName, bool bBakAndRename, DwgVersion version, object security)
        {
            string path = PathUtil.Native(fileName);
            DrawingFile.Save(this, path);
            filename = Path.GetFullPath(path);
        }

        /// <summary>Copies the model space of the source drawing into a new block definition of this drawing, with the
        /// named objects (layers, linetypes, text styles, dimension styles, blocks, multileader styles) that this drawing
        /// lacks. Returns the new block definition.</summary>
        public ObjectId Insert(string blockName, Database dataBase, bool preserveSourceDatabase)
        {
            if (dataBase == null) throw new Runtime.Exception(ErrorStatus.InvalidInput);
            return DrawingCopy.InsertAsBlock(this, blockName, dataBase);
        }

        /// <summary>Copies the source model space entities into this model space, transformed.</summary>
        public void Insert(Matrix3d transform, Database dataBase, bool preserveSourceDatabase)
        {
            DrawingCopy.InsertIntoModelSpace(this, transform, dataBase);
        }

        /// <summary>
        /// The sourceBlockName argument is ignored and the source's model space is copied instead,
        /// unlike the host, which copies the named block of the source drawing. Every Insert
        /// overload here also ignores preserveSourceDatabase.
        /// </summary>
        public ObjectId Insert(string sourceBlockName, string destinationBlockName, Database dataBase, bool preserveSourceDatabase)
        {
            return DrawingCopy.InsertAsBlock(this, destinationBlockName, dataBase);
        }

        private System.Drawing.Bitmap thumbnail;
        /// <summary>The preview picture: the one set, else drawn from the model space (the file format keeps none).</summary>
        public System.Drawing.Bitmap ThumbnailBitmap { get { return thumbnail ?? Thumbnail.Render(this); } set { thumbnail = value; } }

        public override string ToString() { return "Database(" + filename + ")"; }
    }

    public class ObjectContextManager
    {
        public ObjectContextCollection GetContextCollection(string name) { return new ObjectContextCollection(); }
    }
    public class ObjectContextCollection
    {
        /// <summary>
        /// Each read gives a new context named "1:1" and assignments are dropped, unlike the host,
        /// where this is the drawing's current annotation scale.
        /// </summary>
        public ObjectContext CurrentContext { get { return new ObjectContext(); } set { } }
    }
    public class ObjectContext
    {
        public string Name { get { return "1:1"; } }
    }
    public enum AnnotativeStates { NotApplicable = 0, False = 1, True = 2 }

    public enum FindFileHint
    {
        Default = 0, FontFile = 1, CompiledShapeFile = 2, TrueTypeFontFile = 3, EmbeddedImageFile = 4, XRefDrawing = 5,
        PatternFile = 6, ArxApplication = 7, FontMapFile = 8, UnderlayFile = 9,
    }

    /// <summary>Finds support files: the absolute name if it exists, else the drawing's folder, the profile's support
    /// search path (HKCU Software\ZWSOFT\ZWCAD\2015\&lt;CurVer&gt;\Profiles\&lt;profile&gt;\Config, value ZWCAD), the folders of
    /// loaded plug-ins and the host's own folder.</summary>
    public class HostApplicationServices
    {
        private static HostApplicationServices current = new HostApplicationServices();
        public static HostApplicationServices Current { get { return current; } set { current = value; } }
        public static Database WorkingDatabase
        {
            get { var d = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument; return d == null ? null : d.Database; }
            // Setting the working database does nothing in this stub, unlike the host, which makes
            // the given database the working one.
            set { }
        }

        public virtual string FindFile(string fileName, Database database, FindFileHint hint)
        {
            string found = SupportPath.Find(fileName, database);
            if (found == null) throw new Runtime.Exception(ErrorStatus.FilerError, "file not found: " + fileName);
            return found;
        }

        public string Program { get { return "ZWCAD"; } }
        public string Product { get { return "ZWCAD+ 2015"; } }
        public string CompanyName { get { return "ZWSOFT"; } }
        public string UserRegistryProductRootKey { get { return SupportPath.ProductKey; } }
        public string MachineRegistryProductRootKey { get { return SupportPath.ProductKey; } }
    }

    public static class SymbolUtilityServices
    {
        public const string BlockModelSpaceName = "*Model_Space";
        public const string BlockPaperSpaceName = "*Paper_Space";

        /// <summary>"C:\x\Door.dwg" -> "Door".</summary>
        public static string GetBlockNameFromInsertPathName(string pathName)
        {
            string n = pathName.Replace('\\', '/');
            n = n.Substring(n.LastIndexOf('/') + 1);
            if (n.EndsWith(".dwg", StringComparison.OrdinalIgnoreCase)) n = n.Substring(0, n.Length - 4);
            return n;
        }

        /// <summary>Throws eInvalidInput when the name holds characters a symbol name must not hold.</summary>
        public static void ValidateSymbolName(string name, bool allowVerticalBar)
        {
            if (!IsValidSymbolName(name, allowVerticalBar)) throw new Runtime.Exception(ErrorStatus.InvalidInput, "invalid symbol name: " + name);
        }

        public static bool IsValidSymbolName(string name, bool allowVerticalBar)
        {
            if (string.IsNullOrEmpty(name) || name.Length > 255) return false;
            if (name != name.Trim()) return false;
            foreach (char c in name)
            {
                if ("<>/\\\":;?*=`,".IndexOf(c) >= 0) return false;
                if (c == '|' && !allowVerticalBar) return false;
                if (c < ' ') return false;
            }
            return true;
        }

        public static string RepairSymbolName(string name, bool allowVerticalBar)
        {
            var chars = name.Select(c => "<>/\\\":;?*=`,|".IndexOf(c) >= 0 || c < ' ' ? '_' : c).ToArray();
            return new string(chars).Trim();
        }

        public static ObjectId GetBlockModelSpaceId(Database db) { return db.Id(db.modelSpace); }
        public static ObjectId GetBlockPaperSpaceId(Database db) { return ((BlockTable)db.Get(db.BlockTableId))[BlockTableRecord.PaperSpace]; }
        public static ObjectId GetLinetypeContinuousId(Database db) { return ((LinetypeTable)db.Get(db.LinetypeTableId))["Continuous"]; }
        public static ObjectId GetLayerZeroId(Database db) { return ((LayerTable)db.Get(db.LayerTableId))["0"]; }
        public static bool IsBlockModelSpaceName(string name) { return string.Equals(name, BlockModelSpaceName, StringComparison.OrdinalIgnoreCase); }
        public static bool IsBlockPaperSpaceName(string name) { return name != null && name.StartsWith(BlockPaperSpaceName, StringComparison.OrdinalIgnoreCase); }
    }
}
