// Stand-in for the ZWCAD host API: ZwSoft.ZwCAD.Runtime (command attributes, extension application, exceptions,
// run-time classes).
using System;
using System.Collections.Generic;

namespace ZwSoft.ZwCAD.Runtime
{
    public interface IExtensionApplication
    {
        void Initialize();
        void Terminate();
    }

    [AttributeUsage(AttributeTargets.Assembly, AllowMultiple = false)]
    public sealed class ExtensionApplicationAttribute : Attribute
    {
        public ExtensionApplicationAttribute(Type type) { Type = type; }
        public Type Type { get; private set; }
    }

    [AttributeUsage(AttributeTargets.Assembly, AllowMultiple = true)]
    public sealed class CommandClassAttribute : Attribute
    {
        public CommandClassAttribute(Type type) { Type = type; }
        public Type Type { get; private set; }
    }

    [Flags]
    public enum CommandFlags
    {
        Modal = 0,
        Transparent = 1,
        UsePickSet = 2,
        Redraw = 4,
        NoPerspective = 8,
        NoMultiple = 16,
        NoTileMode = 32,
        NoPaperSpace = 64,
        NoOem = 256,
        Undefined = 512,
        InProgress = 1024,
        Defun = 2048,
        NoNewStack = 65536,
        NoInternalLock = 131072,
        DocReadLock = 524288,
        DocExclusiveLock = 1048576,
        Session = 2097152,
        Interruptible = 4194304,
        NoHistory = 8388608,
        NoUndoMarker = 16777216,
        NoBlockEditor = 33554432,
    }

    [AttributeUsage(AttributeTargets.Method, AllowMultiple = true)]
    public sealed class CommandMethodAttribute : Attribute
    {
        public CommandMethodAttribute(string globalName) : this(null, globalName, null, CommandFlags.Modal) { }
        public CommandMethodAttribute(string globalName, CommandFlags flags) : this(null, globalName, null, flags) { }
        public CommandMethodAttribute(string groupName, string globalName, CommandFlags flags) : this(groupName, globalName, null, flags) { }
        public CommandMethodAttribute(string groupName, string globalName, string localizedNameId, CommandFlags flags)
        {
            GroupName = groupName; GlobalName = globalName; LocalizedNameId = localizedNameId; Flags = flags;
        }
        public string GroupName { get; private set; }
        public string GlobalName { get; private set; }
        public string LocalizedNameId { get; private set; }
        public CommandFlags Flags { get; private set; }
    }

    [AttributeUsage(AttributeTargets.Method, AllowMultiple = true)]
    public sealed class LispFunctionAttribute : Attribute
    {
        public LispFunctionAttribute(string globalName) { GlobalName = globalName; }
        public LispFunctionAttribute(string globalName, string localizedNameId) { GlobalName = globalName; LocalizedNameId = localizedNameId; }
        public string GlobalName { get; private set; }
        public string LocalizedNameId { get; private set; }
    }

    public enum ErrorStatus
    {
        OK = 0,
        NotImplementedYet = 1,
        NotApplicable = 3,
        InvalidInput = 4,
        AmbiguousInput = 5,
        InvalidKey = 7,
        NullObjectId = 8,
        UnknownHandle = 34,
        NullHandle = 35,
        BrokenHandle = 36,
        WasErased = 42,
        NotInDatabase = 43,
        KeyNotFound = 79,
        DuplicateKey = 80,
        InvalidDwgVersion = 83,
        FileNotFound = 110,
        NotOpenForWrite = 118,
        WasOpenedForRead = 128,
        FilerError = 11,
        NoActiveTransactions = 251,
        DuplicateRecordName = 141,
        NotThatKindOfClass = 7000,
        BadLayerName = 7001,
        InvalidSymbolTableName = 7002,
        LockViolation = 7003,
        NoDocument = 7004,
        NotAllowedForThisProxy = 7005,
        UserBreak = 7006,
        OnLockedLayer = 7007,
        InvalidLayer = 7008,
        NoViewport = 7009,
    }

    public class Exception : System.Exception
    {
        public Exception() : this(ErrorStatus.NotImplementedYet) { }
        public Exception(ErrorStatus errorStatus) : base("e" + errorStatus.ToString()) { ErrorStatus = errorStatus; }
        public Exception(ErrorStatus errorStatus, string message) : base("e" + errorStatus.ToString() + (string.IsNullOrEmpty(message) ? "" : ": " + message)) { ErrorStatus = errorStatus; }
        public ErrorStatus ErrorStatus { get; private set; }
    }

    public class DisposableWrapper : IDisposable
    {
        public bool IsDisposed { get; private set; }
        /// <summary>
        /// Dispose here only sets IsDisposed, whereas the public class also releases the native
        /// object the wrapper holds.
        /// </summary>
        public virtual void Dispose() { IsDisposed = true; }
        /// <summary>
        /// UnmanagedObject is always IntPtr.Zero in this stub, while the public property gives the
        /// address of the wrapped native object.
        /// </summary>
        public IntPtr UnmanagedObject { get { return IntPtr.Zero; } }
        public static bool operator ==(DisposableWrapper a, DisposableWrapper b) { return ReferenceEquals(a, b); }
        public static bool operator !=(DisposableWrapper a, DisposableWrapper b) { return !ReferenceEquals(a, b); }
        public override bool Equals(object obj) { return ReferenceEquals(this, obj); }
        public override int GetHashCode() { return System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(this); }
    }

    public class RXObject : DisposableWrapper
    {
        private static readonly Dictionary<Type, RXClass> classes = new Dictionary<Type, RXClass>();

        /// <summary>The run-time class of a managed type (one instance per type, so = compares by identity).</summary>
        public static RXClass GetClass(Type type)
        {
            // This stub builds a class from the type's name on first request, with AcDb plus the
            // name for unlisted types, instead of returning the class the host registered for that
            // type.
            lock (classes)
            {
                RXClass c;
                if (!classes.TryGetValue(type, out c))
                {
                    string name, dxf;
                    ClassNames(type, out name, out dxf);
                    RXClass parent = null;
                    if (type.BaseType != null && type.BaseType != typeof(object) && type.BaseType != typeof(DisposableWrapper))
                        parent = GetClass(type.BaseType);
                    c = new RXClass(name, dxf, parent, type);
                    classes[type] = c;
                }
                return c;
            }
        }

        private static void ClassNames(Type t, out string name, out string dxf)
        {
            switch (t.Name)
            {
                case "Line": name = "AcDbLine"; dxf = "LINE"; return;
                case "Circle": name = "AcDbCircle"; dxf = "CIRCLE"; return;
                case "Arc": name = "AcDbArc"; dxf = "ARC"; return;
                case "Polyline": name = "AcDbPolyline"; dxf = "LWPOLYLINE"; return;
                case "Polyline2d": name = "AcDb2dPolyline"; dxf = "POLYLINE"; return;
                case "DBPoint": name = "AcDbPoint"; dxf = "POINT"; return;
                case "DBText": name = "AcDbText"; dxf = "TEXT"; return;
                case "MText": name = "AcDbMText"; dxf = "MTEXT"; return;
                case "AttributeDefinition": name = "AcDbAttributeDefinition"; dxf = "ATTDEF"; return;
                case "AttributeReference": name = "AcDbAttribute"; dxf = "ATTRIB"; return;
                case "BlockReference": name = "AcDbBlockReference"; dxf = "INSERT"; return;
                case "RotatedDimension": name = "AcDbRotatedDimension"; dxf = "DIMENSION"; return;
                case "AlignedDimension": name = "AcDbAlignedDimension"; dxf = "DIMENSION"; return;
                case "Dimension": name = "AcDbDimension"; dxf = "DIMENSION"; return;
                case "Viewport": name = "AcDbViewport"; dxf = "VIEWPORT"; return;
                case "Hatch": name = "AcDbHatch"; dxf = "HATCH"; return;
                case "Table": name = "AcDbTable"; dxf = "ACAD_TABLE"; return;
                case "MLeader": name = "AcDbMLeader"; dxf = "MULTILEADER"; return;
                case "BlockTableRecord": name = "AcDbBlockTableRecord"; dxf = "BLOCK_RECORD"; return;
                case "LayerTableRecord": name = "AcDbLayerTableRecord"; dxf = "LAYER"; return;
                case "LinetypeTableRecord": name = "AcDbLinetypeTableRecord"; dxf = "LTYPE"; return;
                case "DimStyleTableRecord": name = "AcDbDimStyleTableRecord"; dxf = "DIMSTYLE"; return;
                case "TextStyleTableRecord": name = "AcDbTextStyleTableRecord"; dxf = "STYLE"; return;
                case "UcsTableRecord": name = "AcDbUCSTableRecord"; dxf = "UCS"; return;
                case "ViewTableRecord": name = "AcDbViewTableRecord"; dxf = "VIEW"; return;
                case "DBDictionary": name = "AcDbDictionary"; dxf = "DICTIONARY"; return;
                case "Layout": name = "AcDbLayout"; dxf = "LAYOUT"; return;
                case "Group": name = "AcDbGroup"; dxf = "GROUP"; return;
                case "MLeaderStyle": name = "AcDbMLeaderStyle"; dxf = "MLEADERSTYLE"; return;
                case "Entity": name = "AcDbEntity"; dxf = ""; return;
                case "Curve": name = "AcDbCurve"; dxf = ""; return;
                case "DBObject": name = "AcDbObject"; dxf = ""; return;
            }
            name = "AcDb" + t.Name; dxf = t.Name.ToUpperInvariant();
        }
    }

    public sealed class RXClass : RXObject
    {
        internal RXClass(string name, string dxfName, RXClass parent, Type type) { Name = name; DxfName = dxfName; MyParent = parent; ManagedType = type; }
        public string Name { get; private set; }
        public string DxfName { get; private set; }
        public RXClass MyParent { get; private set; }
        internal Type ManagedType { get; private set; }
        public bool IsDerivedFrom(RXClass other)
        {
            for (RXClass c = this; c != null; c = c.MyParent) if (ReferenceEquals(c, other)) return true;
            return false;
        }
        public static bool operator ==(RXClass a, RXClass b) { return ReferenceEquals(a, b); }
        public static bool operator !=(RXClass a, RXClass b) { return !ReferenceEquals(a, b); }
        public override bool Equals(object obj) { return ReferenceEquals(this, obj); }
        public override int GetHashCode() { return Name.GetHashCode(); }
        public override string ToString() { return Name; }
    }
}
